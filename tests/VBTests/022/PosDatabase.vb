Imports System.Data
Imports System.Data.Odbc

''' <summary>
''' Rows for the record classes come from a provider reader, as 021 hands them over: here an
''' in-memory SQLite database through unixODBC (a missing column throws IndexOutOfRangeException,
''' as with SqlClient).
''' </summary>
Friend Module PosDatabase

    Friend Function Query(sql As String) As IDataReader
        Dim connection As New OdbcConnection("Driver=/usr/lib/x86_64-linux-gnu/odbc/libsqlite3odbc.so;Database=:memory:")
        connection.Open()
        Return New OdbcCommand(sql, connection).ExecuteReader(CommandBehavior.CloseConnection)
    End Function

End Module
