' Wraps OLE DB access in functions that return True on success and report any failure through a
' ByRef error string instead of throwing. Most of them build a connection from the given
' connection string, run one command with a 600-second timeout, fill a new DataSet or execute a
' non-query, and close the connection before returning. The overloads that take a ByRef connection
' create it only when it is Nothing, open it only when it is closed, and leave it open for the
' caller to close. OleDbException failures are formatted by DisplayADOErrors, and other exceptions
' become text in the error string. The select functions hand their DataSet back in Finally, so a
' partly filled DataSet can reach the caller even when the function returns False.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb


''' <summary>
''' Holds no per-call state: every data method works only on its arguments and local objects, so
''' calls do not depend on each other.
''' </summary>
Public Class MXOleDBDataServer
    Inherits System.ComponentModel.Component


    ''' <summary>
    ''' Prefix for messages from non-OLE DB exceptions; the two update methods do not use it and
    ''' return the bare exception text.
    ''' </summary>
    Const sErrorString As String = "MXOleDBDataServer: Proc: "
    Private components As System.ComponentModel.Container = Nothing

    ''' <summary>
    ''' InitializeComponent only creates the designer container; nothing here touches a database.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'OleDbDataReader not possible
    Public Function dbsMXOleDB_SelectDataSet(ByVal sConnect As String, ByVal sSelect As String, _
                                             ByVal sTableName As String, ByRef dsDataSet As System.Data.DataSet, _
                                             ByRef sError As String) As Boolean

        ' These locals are not initialised, so Finally tests them for Nothing in case construction
        ' threw before they were assigned.
        Dim dbConnection As OleDb.OleDbConnection
        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet

        ' Stays False unless every step in Try completes, because it is set only as the last
        ' statement there.
        Dim bRet As Boolean = False

        Try

            dbConnection = New OleDb.OleDbConnection(sConnect)

            dbSelectCmd = New OleDb.OleDbCommand(sSelect, dbConnection)

            'Have to get this command set here
            dbSelectCmd.CommandTimeout = 600

            ' The adapter wraps the command, so Fill uses the command's connection and its
            ' 600-second timeout.
            dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)
            oDataSet = New System.Data.DataSet("DataSetName")

            ' AddWithKey makes Fill also load primary key information, so the new table gets key
            ' constraints that later Find or update calls can rely on.
            dbDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey

            ' Opened explicitly, so Fill leaves the connection open and the code below must close
            ' it.
            dbConnection.Open()

            dbDataAdapter.Fill(oDataSet, sTableName)

            ' Closed on the success path; Finally closes only if the connection is still open,
            ' which covers a throw from Fill.
            dbConnection.Close()
            dbConnection.Dispose()

            dbDataAdapter.Dispose()
            dbDataAdapter = Nothing

            dbSelectCmd.Dispose()
            dbSelectCmd = Nothing

            bRet = True

        Catch e As OleDb.OleDbException
            ' This catch has to come before the general Exception catch, or OleDbException would
            ' never reach DisplayADOErrors.
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_SelectDataSet: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
            ' The DataSet is returned even after a failure once it has been created, so callers
            ' must check the return value; if the failure came earlier, dsDataSet keeps its prior
            ' value.
            If Not (oDataSet Is Nothing) Then
                dsDataSet = oDataSet
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function

    'OleDbDataReader not possible
    Public Function dbsMXOleDB_SelectDataSet(ByVal sConnect As String, ByVal sSelect As String, _
                                             ByVal sTableName As String, ByRef dsDataSet As System.Data.DataSet, _
                                             ByRef sError As String, ByRef dbConnection As OleDb.OleDbConnection) As Boolean

        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet


        Dim bRet As Boolean = False

        Try

            ' Because the parameter is ByRef, a connection created here goes back to the caller,
            ' who then owns it and must close it.
            If dbConnection Is Nothing Then
                dbConnection = New OleDb.OleDbConnection(sConnect)
            End If

            dbSelectCmd = New OleDb.OleDbCommand(sSelect, dbConnection)

            'Have to get this command set here
            dbSelectCmd.CommandTimeout = 600

            dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)
            oDataSet = New System.Data.DataSet("DataSetName")

            dbDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey

            ' Opening only when it is not already open lets a caller run several calls in a row on
            ' one open connection.
            If (dbConnection.State <> ConnectionState.Open) Then
                dbConnection.Open()
            End If

            dbDataAdapter.Fill(oDataSet, sTableName)

            ' Disposing the adapter and the command does not close the shared connection.
            dbDataAdapter.Dispose()
            dbSelectCmd.Dispose()
            dbSelectCmd = Nothing

            'don't dispose connection here, we will dispose in calling method

            bRet = True

        Catch e As OleDb.OleDbException
            ' No Finally closes the connection on failure here; the connection stays with the
            ' caller in whatever state the error left it.
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_SelectDataSet: " & e.ToString
        Finally
            If Not (oDataSet Is Nothing) Then
                dsDataSet = oDataSet
                oDataSet.Dispose()
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function

    'OleDbDataReader not possible
    Public Function dbsMXOleDB_SelectDataSet_NoMSA(ByVal sConnect As String, ByVal sSelect As String, _
                                             ByVal sTableName As String, ByRef dsDataSet As System.Data.DataSet, _
                                             ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet


        Dim bRet As Boolean = False

        Try

            dbConnection = New OleDb.OleDbConnection(sConnect)

            dbSelectCmd = New OleDb.OleDbCommand(sSelect, dbConnection)

            'Have to get this command set here
            dbSelectCmd.CommandTimeout = 600

            ' MissingSchemaAction is left at its default, so Fill creates the columns but no
            ' primary key, unlike the first overload.
            dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)
            oDataSet = New System.Data.DataSet("DataSetName")

            dbConnection.Open()

            dbDataAdapter.Fill(oDataSet, sTableName)

            dbConnection.Close()
            dbConnection.Dispose()

            dbDataAdapter.Dispose()
            dbDataAdapter = Nothing

            dbSelectCmd.Dispose()
            dbSelectCmd = Nothing

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_SelectDataSet: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
            If Not (oDataSet Is Nothing) Then
                dsDataSet = oDataSet
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Runs sSelect as a row-returning command and passes back the first column of its result as
    ''' sID; the DataSet itself is discarded.
    ''' </summary>
    Public Function dbsMXOleDB_Insert(ByVal sConnect As String, _
                                        ByVal sSelect As String, _
                                        ByRef sID As String, _
                                        ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet

        Dim bRet As Boolean = False

        Try

            dbConnection = New OleDb.OleDbConnection(sConnect)

            dbSelectCmd = New OleDb.OleDbCommand(sSelect, dbConnection)

            'Have to get this command set here
            dbSelectCmd.CommandTimeout = 600

            dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)
            oDataSet = New System.Data.DataSet("DataSetName")

            dbConnection.Open()

            ' Uses the fixed table name "TableName", which the loop below reads back.
            dbDataAdapter.Fill(oDataSet, "TableName")

            dbConnection.Close()
            dbConnection.Dispose()

            dbDataAdapter.Dispose()
            dbDataAdapter = Nothing

            dbSelectCmd.Dispose()
            dbSelectCmd = Nothing

            Dim dr As DataRow
            ' Each row overwrites sID, so the last row wins: result rows holding 5 and then 7
            ' leave sID = "7". With no rows, sID keeps its incoming value and the function still
            ' returns True.
            For Each dr In oDataSet.Tables("TableName").Rows
                sID = dr(0).ToString
            Next

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_Insert: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
            If Not (oDataSet Is Nothing) Then
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Fills one DataSet with several tables, running sSelect(i) into the table named sTableName(i)
    ''' over a single connection.
    ''' </summary>
    Public Function dbsMXOleDB_SelectDataSetMulti(ByVal sConnect As String, _
                                                    ByVal sSelect As String(), ByVal sTableName As String(), _
                                                    ByVal iTableCount As Integer, _
                                                    ByRef dsDataSet As System.Data.DataSet, _
                                                    ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet
        Dim i As Integer
        Dim bRet As Boolean = False

        Try

            dbConnection = New OleDb.OleDbConnection(sConnect)

            ' Opened once before the loop, so every Fill reuses the same open connection and none
            ' of them closes it.
            dbConnection.Open()
            'Have to get this command set here

            oDataSet = New System.Data.DataSet("DataSetName")

            ' iTableCount drives the loop, and both arrays need at least that many entries. With
            ' iTableCount = 2 it runs sSelect(0) into sTableName(0), then sSelect(1) into
            ' sTableName(1). A short array raises IndexOutOfRangeException, which the general
            ' catch handles.
            For i = 0 To iTableCount - 1

                dbSelectCmd = New OleDb.OleDbCommand(sSelect(i), dbConnection)
                dbSelectCmd.CommandTimeout = 600

                dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)


                dbDataAdapter.Fill(oDataSet, sTableName(i))

                dbDataAdapter.Dispose()
                dbDataAdapter = Nothing

                dbSelectCmd.Dispose()
                dbSelectCmd = Nothing
            Next i
            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_SelectDataSetMulti: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
            ' If query i fails, the tables already filled for earlier indexes still reach the
            ' caller in dsDataSet.
            If Not (oDataSet Is Nothing) Then
                dsDataSet = oDataSet
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function


    ''' <summary>
    ''' Builds one message from the exception's Source followed by one line per OleDbError in its
    ''' Errors collection.
    ''' </summary>
    Public Function DisplayADOErrors(ByVal myOleDBException As OleDbException) As String

        Dim intIndex As Integer
        Dim strError As String = String.Empty
        ' CR followed by LF, used to put each provider error on its own line.
        Dim crlf As String = Chr(13) & Chr(10)

        strError = "Error generated by object " _
          & myOleDBException.Source.ToString

        ' With two provider errors, the result is the source line, then "Index #0 - Error: …" and
        ' "Index #1 - Error: …" on separate lines.
        For intIndex = 0 To myOleDBException.Errors.Count - 1

            strError = strError & crlf _
              & "Index #" & intIndex.ToString() & " - Error: " _
              & myOleDBException.Errors.Item(intIndex).ToString()

        Next

        Return strError

    End Function

    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a single-quoted SQL literal: it's
    ''' becomes it''s.
    ''' </summary>
    Public Function SQLEncode(ByVal ls As String) As String
        ' In Visual Basic, Nothing also equals "", so for both empty and Nothing input the
        ' function exits without assigning a result and returns Nothing.
        If ls = "" Then
            Exit Function
        End If

        ls = ls.Replace("'", "''")

        SQLEncode = ls
    End Function

    ''' <summary>
    ''' Runs sQry with ExecuteNonQuery on a connection of its own; the affected-row count is
    ''' discarded, and only success or failure is reported.
    ''' </summary>
    Public Function dbsMXOleDB_ExecQuery(ByVal sConnect As String, ByVal sQry As String, ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbQryCmd As OleDb.OleDbCommand

        Dim bRet As Boolean = False

        Try

            dbConnection = New OleDb.OleDbConnection(sConnect)

            dbQryCmd = New OleDb.OleDbCommand(sQry, dbConnection)
            'Have to get this command set here
            dbQryCmd.CommandTimeout = 600

            dbConnection.Open()

            dbQryCmd.ExecuteNonQuery()

            dbConnection.Close()
            dbConnection.Dispose()


            dbQryCmd.Dispose()
            dbQryCmd = Nothing

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_ExecQuery: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Same as the previous overload, but on a caller-owned connection that it creates when
    ''' Nothing, opens when closed and never closes.
    ''' </summary>
    Public Function dbsMXOleDB_ExecQuery(ByVal sConnect As String, ByVal sQry As String, ByRef sError As String, ByRef dbConnection As OleDb.OleDbConnection) As Boolean

        Dim dbQryCmd As OleDb.OleDbCommand


        Dim bRet As Boolean = False

        Try

            ' A connection created here is returned through the ByRef parameter, and the caller
            ' must close it.
            If dbConnection Is Nothing Then
                dbConnection = New OleDb.OleDbConnection(sConnect)
            End If

            dbQryCmd = New OleDb.OleDbCommand(sQry, dbConnection)
            'Have to get this command set here
            dbQryCmd.CommandTimeout = 600

            If (dbConnection.State <> ConnectionState.Open) Then
                dbConnection.Open()
            End If

            dbQryCmd.ExecuteNonQuery()
            ' The command is disposed only on the success path; with no Finally, a failure leaves
            ' both the command and the connection as they were.
            dbQryCmd.Dispose()
            'don't dispose connection here, we will dispose in calling method

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_ExecQuery: " & e.ToString
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Calls a stored procedure with string parameters and fills the table sTableName of a new
    ''' DataSet with the rows it returns.
    ''' </summary>
    Public Function dbsMXOleDB_SProc(ByVal sConnect As String, ByVal sSP As String, ByVal iPRMCount As Integer, _
                                             ByVal sPRM As String(), ByVal sPRMValue As String(), ByVal sTableName As String, _
                                             ByRef dsDataSet As Data.DataSet, ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbParam As OleDb.OleDbParameter
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet
        Dim bRet As Boolean = False
        Dim i As Integer

        Try
            dbConnection = New OleDb.OleDbConnection(sConnect)

            dbSelectCmd = New OleDb.OleDbCommand(sSP, dbConnection)
            'Have to get this command set here
            dbSelectCmd.CommandTimeout = 600
            ' StoredProcedure makes sSP the procedure name rather than SQL text.
            dbSelectCmd.CommandType = CommandType.StoredProcedure

            ' Parameters are added in array order, and the OLE DB provider binds them by position,
            ' so sPRM and sPRMValue must follow the procedure's declared order. iPRMCount must not
            ' exceed either array's length.
            For i = 0 To iPRMCount - 1
                dbParam = New OleDb.OleDbParameter
                dbParam.ParameterName = sPRM(i)
                ' Every value is a String and no OleDbType is set, so the type is inferred from
                ' String.
                dbParam.Value = sPRMValue(i)
                dbSelectCmd.Parameters.Add(dbParam)
                dbParam = Nothing
            Next i

            dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)
            oDataSet = New System.Data.DataSet("DataSetName")

            dbConnection.Open()

            dbDataAdapter.Fill(oDataSet, sTableName)

            dbConnection.Close()
            dbConnection.Dispose()

            dbDataAdapter.Dispose()
            dbDataAdapter = Nothing

            dbSelectCmd.Dispose()
            dbSelectCmd = Nothing

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_SProc: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
            If Not (oDataSet Is Nothing) Then
                dsDataSet = oDataSet
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Writes pending changes in dsDataSet's table sTableName back to the database, using commands
    ''' derived from the SELECT in sQry.
    ''' </summary>
    Public Function dbsMXOleDB_UpdateDataSet(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, _
                                        ByVal dsDataSet As Data.DataSet, ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim dbCmdBuilder As OleDb.OleDbCommandBuilder
        Dim bRet As Boolean = False


        Try
            dbConnection = New OleDb.OleDbConnection(sConnect)

            ' Built from the query text and the connection string, so the adapter makes and
            ' manages its own connection for Update.
            dbDataAdapter = New OleDb.OleDbDataAdapter(sQry, sConnect)

            ' The command builder generates INSERT, UPDATE and DELETE from sQry, which therefore
            ' has to select from one table and include a primary key or unique column for update
            ' and delete generation.
            dbCmdBuilder = New OleDb.OleDbCommandBuilder(dbDataAdapter)

            ' Update sends only rows whose RowState is Added, Modified or Deleted, and accepts the
            ' changes on the rows it writes successfully.
            dbDataAdapter.Update(dsDataSet, sTableName)

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Updates several tables of one DataSet, pairing sQry(i) with sTableName(i) for i from 0 to
    ''' iTableCount - 1.
    ''' </summary>
    Public Function dbsMXOleDB_UpdateDataSetMulti(ByVal sConnect As String, ByVal sQry As String(), ByVal sTableName As String(), _
                                                ByVal iTableCount As Integer, ByVal dsDataSet As Data.DataSet, _
                                                ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim dbCmdBuilder As OleDb.OleDbCommandBuilder
        Dim bRet As Boolean = False
        Dim i As Integer

        Try
            dbConnection = New OleDb.OleDbConnection(sConnect)

            ' Each table gets its own adapter and command builder. The tables are written in array
            ' order, and a failure stops the loop, so tables already updated stay written.
            For i = 0 To iTableCount - 1
                dbDataAdapter = New OleDb.OleDbDataAdapter(sQry(i), sConnect)

                dbCmdBuilder = New OleDb.OleDbCommandBuilder(dbDataAdapter)
                dbDataAdapter.Update(dsDataSet, sTableName(i))

            Next i

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Fills a DataSet with a window of the query result rather than all of it, for paging.
    ''' </summary>
    Public Function dbsMXOleDB_SelectDataSetWithMaxRecords(ByVal sConnect As String, ByVal sSelect As String, _
                                                        ByVal sTableName As String, ByVal iStartRecord As Integer, _
                                                        ByVal iMaxRecords As Integer, ByRef dsDataSet As System.Data.DataSet, _
                                                        ByRef sError As String) As Boolean

        Dim dbConnection As OleDb.OleDbConnection
        Dim dbSelectCmd As OleDb.OleDbCommand
        Dim dbDataAdapter As OleDb.OleDbDataAdapter
        Dim oDataSet As System.Data.DataSet
        Dim bRet As Boolean = False

        Try

            dbConnection = New OleDb.OleDbConnection(sConnect)

            dbSelectCmd = New OleDb.OleDbCommand(sSelect, dbConnection)

            'Have to get this command set here
            dbSelectCmd.CommandTimeout = 600

            dbDataAdapter = New OleDb.OleDbDataAdapter(dbSelectCmd)
            oDataSet = New System.Data.DataSet("DataSetName")
            dbConnection.Open()
            ' Skips the first iStartRecord rows (counting from zero) and keeps at most
            ' iMaxRecords. With start 20 and max 10 it keeps result rows 21 to 30, but the
            ' database still runs the whole query.
            dbDataAdapter.Fill(oDataSet, iStartRecord, iMaxRecords, sTableName)

            dbConnection.Close()
            dbConnection.Dispose()

            dbDataAdapter.Dispose()
            dbDataAdapter = Nothing

            dbSelectCmd.Dispose()
            dbSelectCmd = Nothing

            bRet = True

        Catch e As OleDb.OleDbException
            sError = DisplayADOErrors(e)
        Catch e As Exception
            sError = sErrorString & "dbsMXOleDB_SelectDataSetWithMaxRecords: " & e.ToString
        Finally
            If Not (dbConnection Is Nothing) AndAlso dbConnection.State = ConnectionState.Open Then
                dbConnection.Close()
                dbConnection.Dispose()
            End If
            If Not (oDataSet Is Nothing) Then
                dsDataSet = oDataSet
                oDataSet = Nothing
            End If
        End Try

        Return bRet

    End Function

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

End Class
