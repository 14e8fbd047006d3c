Imports System.Data.SqlClient
Imports System.IO
Imports Brinofen.POS.Common

''' <summary>
''' A fresh database on the SQL Server stand-in (started through 009's StandIn): a new SQLite file,
''' LiveLinkConfiguration.ConnectionString pointed at it and the LiveLink tables installed by the
''' program's own InstallSchema. The 001, 002, 005 and 029 tests share it.
''' </summary>
Public NotInheritable Class SqlStandIn
    Implements IDisposable

    Private ReadOnly _directory As String = Path.Combine(Path.GetTempPath(), "sqlstandin_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _server As StandIn
    Public ReadOnly ConnectionString As String

    Public Sub New()
        Directory.CreateDirectory(_directory)
        _server = New StandIn("SqlServer", String.Format("""{0}"" ""{1}""", Path.Combine(_directory, "pos.db"), Path.Combine(_directory, "sql.log")))
        ConnectionString = String.Format("Data Source=127.0.0.1,{0};Initial Catalog=LiveLink;User ID=livelink;Password=livelink", _server.Port)
        LiveLinkConfiguration.ConnectionString = ConnectionString
        Brinofen.Services.LiveLink.LiveLinkService.InstallSchema(ConnectionString)
    End Sub

    ''' <summary>Runs each statement in turn on one connection.</summary>
    Public Sub Execute(ParamArray statements As String())
        Using connection As New SqlConnection(ConnectionString)
            connection.Open()
            For Each statement As String In statements
                Using command As New SqlCommand(statement, connection)
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Public Function Query(sql As String) As DataTable
        Dim table As New DataTable()
        Using adapter As New SqlDataAdapter(sql, ConnectionString)
            adapter.Fill(table)
        End Using
        Return table
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Directory.Delete(_directory, True)
    End Sub

End Class
