' Wraps ODBC data access in a component whose data functions each build a connection from the
' given connection string, run one or more statements or a stored procedure, and close the
' connection in a Finally block. Results go back through ByRef parameters: a filled DataSet or an
' ID string, plus an error text. The Boolean return value reports success. ODBC failures are
' turned into text by DisplayADOErrors, while other exceptions are reported as text, in most
' functions with the class prefix and procedure name. The class holds no connection or query state
' between calls, so the functions can be called in any order, and SQLEncode doubles single quotes
' for callers that build SQL text by hand.
Imports System.Data.Odbc

Public Class MXODBCDataServer
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' Prefix for non-ODBC error texts, giving for example "MXODBCDataServer: Proc:
    ''' dbsMXODBC_ExecQuery: " followed by the full exception text.
    ''' </summary>
    Const sErrorString As String = "MXODBCDataServer: Proc: "

    Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'The associated components List.
    Private components As System.ComponentModel.Container

#Region " Component Designer generated code "

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' Runs one SELECT into a new DataSet table named sTableName and returns True once Fill
    ''' completes. On failure sError is set and False is returned, while on success sError is left
    ''' as the caller passed it.
    ''' </summary>
    Public Function dbsMXODBC_SelectDataSet(ByVal sConnect As String, _
                                    ByVal sSelect As String, _
                                    ByVal sTableName As String, _
                                    ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean

        Const sPROC As String = "dbsMXODBC_SelectDataSet"
        Dim bSuccess As Boolean = False
        Dim objDataAdapter As OdbcDataAdapter = Nothing
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim ObjOdbcCommand As OdbcCommand
        Dim dsRetDataSet As DataSet = Nothing

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ObjOdbcCommand = New OdbcCommand(sSelect, objOdbcConnection)
            'Changed Commandtimeout to 10min from its default value.
            ObjOdbcCommand.CommandTimeout = 600
            objDataAdapter = New OdbcDataAdapter(ObjOdbcCommand)
            dsRetDataSet = New DataSet("DataSetName")
            ' AddWithKey makes Fill read key information into the schema, so the table gets a
            ' primary key and rows with the same key value are merged into one row instead of
            ' appearing twice.
            objDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' The connection is opened before Fill, so Fill leaves it open afterwards; the Finally
            ' block is what closes it.
            objOdbcConnection.Open()
            objDataAdapter.Fill(dsRetDataSet, sTableName)

            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If

            ' Assigned in Finally so the caller receives the DataSet whenever it was created,
            ' including an empty or partly filled one after a failed Fill; dsDataSet is left
            ' unchanged only if the failure came before this line ran.
            If Not dsRetDataSet Is Nothing Then
                dsDataSet = dsRetDataSet
            End If
        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Same flow as dbsMXODBC_SelectDataSet, but no key information is added, so duplicate rows
    ''' stay as separate rows. Constraint checking is also switched off on the returned DataSet.
    ''' </summary>
    Public Function dbsMXODBC_SelectDataSet_NoMSA(ByVal sConnect As String, _
                                    ByVal sSelect As String, _
                                    ByVal sTableName As String, _
                                    ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean

        Const sPROC As String = "dbsMXODBC_SelectDataSet"
        Dim bSuccess As Boolean = False
        Dim objDataAdapter As OdbcDataAdapter = Nothing
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim ObjOdbcCommand As OdbcCommand
        Dim dsRetDataSet As DataSet = Nothing

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ObjOdbcCommand = New OdbcCommand(sSelect, objOdbcConnection)
            'Changed Commandtimeout to 10min from its default value.
            ObjOdbcCommand.CommandTimeout = 600
            objDataAdapter = New OdbcDataAdapter(ObjOdbcCommand)
            dsRetDataSet = New DataSet("DataSetName")
            ' With constraints off, Fill can load rows that would break unique or foreign-key
            ' rules, and the caller gets the DataSet with this setting still False.
            dsRetDataSet.EnforceConstraints = False
            objOdbcConnection.Open()
            objDataAdapter.Fill(dsRetDataSet, sTableName)

            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If

            If Not dsRetDataSet Is Nothing Then
                dsDataSet = dsRetDataSet
            End If
        End Try

        Return bSuccess

    End Function

    '-----------------------------------------------------------------------------------
    ' Function Name	    : dbsMXODBC_Insert 
    ' Description	    :This Function will Open the Connection, run the statement
    '                       and get the ID from the returned Set.
    ' Return Type	    : Boolean
    ' Creation Date	    : 04/06/2005
    '-----------------------------------------------------------------------------------
    Public Function dbsMXODBC_Insert(ByVal sConnect As String, _
                                    ByVal sSelect As String, _
                                    ByRef sID As String, ByRef sError As String) As Boolean

        ' Any non-ODBC failure is reported under this name; no DataSet is passed back to the
        ' caller.
        Const sPROC As String = "dbsMXODBC_Insert"

        Dim bSuccess As Boolean = False
        Dim objDataAdapter As OdbcDataAdapter = Nothing
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim ObjOdbcCommand As OdbcCommand
        Dim dsRetDataSet As DataSet = Nothing
        Dim drow As DataRow


        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ObjOdbcCommand = New OdbcCommand(sSelect, objOdbcConnection)
            'Changed Commandtimeout to 10min from its default value.
            ObjOdbcCommand.CommandTimeout = 600
            objDataAdapter = New OdbcDataAdapter(ObjOdbcCommand)
            dsRetDataSet = New DataSet("DataSetName")
            objOdbcConnection.Open()
            ' The result always goes into a table fixed as "TableName", which the loop below reads
            ' by that same name.
            objDataAdapter.Fill(dsRetDataSet, "TableName")

            ' Each row overwrites sID, so sID ends as the first column of the last row; for
            ' returned IDs 5 then 7, sID is "7". If no rows come back, sID keeps the caller's
            ' value and the function still returns True.
            For Each drow In dsRetDataSet.Tables("TableName").Rows
                sID = (drow(0)).ToString()
            Next

            bSuccess = True

        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If
        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Runs iTableCount SELECTs over one connection into one DataSet, filling sSelect(i) into table
    ''' sTableName(i). Both arrays need at least iTableCount entries, or the index error is caught
    ''' by the general handler and reported in sError. A count of zero returns an empty DataSet and
    ''' True.
    ''' </summary>
    Public Function dbsMXODBC_SelectDataSetMulti(ByVal sConnect As String, _
                                    ByVal sSelect() As String, _
                                    ByVal sTableName() As String, _
                                    ByVal iTableCount As Integer, _
                                    ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean

        Const sPROC As String = "dbsMXODBC_SelectDataSetMulti"

        Dim bSuccess As Boolean = False
        Dim objDataAdapter As OdbcDataAdapter = Nothing
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim ObjOdbcCommand As OdbcCommand
        Dim dsRetDataSet As DataSet = Nothing
        Dim i As Integer

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ' Opened once before the loop so every statement reuses the same open connection; Fill
            ' leaves it open, and Finally closes it.
            objOdbcConnection.Open()
            dsRetDataSet = New DataSet("DataSetName")
            For i = 0 To iTableCount - 1

                ObjOdbcCommand = New OdbcCommand(sSelect(i), objOdbcConnection)
                'Changed Commandtimeout to 10min from its default value.
                ObjOdbcCommand.CommandTimeout = 600

                objDataAdapter = New OdbcDataAdapter(ObjOdbcCommand)
                ' Giving the same table name twice appends the second result's rows to the
                ' existing table. If a later statement fails, the tables filled so far are still
                ' returned through Finally.
                objDataAdapter.Fill(dsRetDataSet, sTableName(i))
                ObjOdbcCommand = Nothing
                objDataAdapter = Nothing
            Next
            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If

            If Not dsRetDataSet Is Nothing Then
                dsDataSet = dsRetDataSet
            End If

        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Builds one text from the exception source followed by one line per OdbcError, each line
    ''' begun with a CR/LF. For two errors the result is "Error generated by object X", then "Index
    ''' #0 - Error: ...", then "Index #1 - Error: ...".
    ''' </summary>
    Public Function DisplayADOErrors(ByVal myOdbcException As OdbcException) As String
        Dim i As Integer
        Dim sError As String = String.Empty
        Dim sReturnValue As String = vbCrLf

        sError = "Error generated by object " + myOdbcException.Source.ToString()
        ' Output error information from the Error object into the 
        ' ErrorString return value.


        Dim ErrorInt As Integer = myOdbcException.Errors.Count - 1
        ' When Errors.Count is 0 the upper bound is -1 and the loop does not run, leaving only the
        ' source line.
        For i = 0 To ErrorInt
            sError = sError & sReturnValue & _
            ("Index #" & i.ToString & " - Error: " & _
               myOdbcException.Errors(i).ToString)

        Next i

        Return sError

    End Function

    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal. For example,
    ''' "O'Brien" becomes "O''Brien" and "''" becomes "''''". An empty or Nothing string compares
    ''' equal to "" and is returned unchanged.
    ''' </summary>
    Public Function SQLEncode(ByVal ls As String) As String
        Dim li As Integer

        If ls = "" Then
        Else
            li = InStr(ls, "'")
            While li > 0
                ' Mid is 1-based: the text before the quote, then two quotes, then the text after
                ' it.
                ls = Mid(ls, 1, li - 1) + "''" + Mid(ls, li + 1)
                ' The search restarts two characters past the old position, which is just after
                ' the pair of quotes just inserted; starting any earlier would find the inserted
                ' quote again and never end.
                li = InStr(li + 2, ls, "'")
            End While
        End If

        Return ls

    End Function

    ''' <summary>
    ''' Executes a statement that returns no rows, such as INSERT, UPDATE or DELETE. The
    ''' affected-row count from ExecuteNonQuery is discarded, so True means only that the statement
    ''' ran without an exception.
    ''' </summary>
    Public Function dbsMXODBC_ExecQuery(ByVal sConnect As String, _
                                        ByVal sQry As String, _
                                        ByRef sError As String) As Boolean

        Const sPROC As String = "dbsMXODBC_ExecQuery"

        Dim bSuccess As Boolean = False
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim objAccessCmd As OdbcCommand

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            objAccessCmd = New OdbcCommand(sQry, objOdbcConnection)
            'Changed Commandtimeout to 10min from its default value.
            objAccessCmd.CommandTimeout = 600
            objOdbcConnection.Open()
            objAccessCmd.ExecuteNonQuery()

            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If
        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Calls the stored procedure sSP with iPRMCount string parameters and fills its result set
    ''' into table sTableName. Both sPRM and sPRMValue need at least iPRMCount entries.
    ''' </summary>
    Public Function dbsMXODBC_SProc(ByVal sConnect As String, ByVal sSP As String, ByVal iPRMCount As Integer, ByVal sPRM() As String, _
                                    ByVal sPRMValue() As String, ByVal sTableName As String, _
                                    ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean

        Const sPROC As String = "dbsMXODBC_SProc"
        Dim bSuccess As Boolean = False
        Dim objDataAdapter As OdbcDataAdapter = Nothing
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim ObjOdbcCommand As OdbcCommand
        Dim dsRetDataSet As DataSet = Nothing
        Dim i As Integer

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ObjOdbcCommand = New OdbcCommand(sSP, objOdbcConnection)
            'Changed Commandtimeout to 10min from its default value.
            ObjOdbcCommand.CommandTimeout = 600
            ' With CommandType.StoredProcedure, the command text is taken as the procedure name
            ' rather than as a full SQL statement.
            ObjOdbcCommand.CommandType = CommandType.StoredProcedure

            Dim myParmObj As OdbcParameter
            For i = 0 To iPRMCount - 1
                myParmObj = New OdbcParameter()
                ' The ODBC provider binds parameters by position, not by name, so the order of
                ' sPRM and sPRMValue must match the parameter order of the procedure.
                myParmObj.ParameterName = sPRM(i)
                myParmObj.Value = sPRMValue(i)
                ObjOdbcCommand.Parameters.Add(myParmObj)
                myParmObj = Nothing
            Next

            objDataAdapter = New OdbcDataAdapter(ObjOdbcCommand)

            dsRetDataSet = New DataSet("DataSetName")
            objOdbcConnection.Open()
            objDataAdapter.Fill(dsRetDataSet, sTableName)
            bSuccess = True

        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If

            If Not dsRetDataSet Is Nothing Then
                dsDataSet = dsRetDataSet
            End If
        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Writes the pending changes of table sTableName back to the database. OdbcCommandBuilder
    ''' derives INSERT, UPDATE and DELETE commands from the SELECT in sQry. That SELECT must cover a
    ''' single table and return its key column for the builder to produce update and delete
    ''' commands.
    ''' </summary>
    Public Function dbsMXODBC_UpdateDataSet(ByVal sConnect As String, _
                                        ByVal sQry As String, _
                                            ByVal sTableName As String, _
                                            ByVal dsDataSet As DataSet, _
                                            ByRef sError As String) As Boolean


        Const sPROC As String = "dbsMXODBC_UpdateDataSet"

        Dim bSuccess As Boolean = False
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim objDataAdapter As OdbcDataAdapter
        Dim objOdbcCmdBuilder As OdbcCommandBuilder

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ' The adapter is built from the connection string, so it creates its own connection
            ' and opens and closes it itself during Update.
            objDataAdapter = New OdbcDataAdapter(sQry, sConnect)
            objOdbcCmdBuilder = New OdbcCommandBuilder(objDataAdapter)

            objDataAdapter.Update(dsDataSet, sTableName)
            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)

        Catch ex As Exception
            ' Unlike the select functions, this error text carries no class prefix or procedure
            ' name.
            sError = ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' Applies dbsMXODBC_UpdateDataSet's approach to each pair sQry(i) and sTableName(i) in turn.
    ''' Each table gets its own adapter and connection, and no transaction is used. A failure on one
    ''' table stops the loop, but changes already written for earlier tables stay in the database.
    ''' </summary>
    Public Function dbsMXODBC_UpdateDataSetMulti(ByVal sConnect As String, _
                                            ByVal sQry() As String, _
                                             ByVal sTableName() As String, _
                                             ByVal iTableCount As Integer, _
                                             ByVal dsDataSet As DataSet, _
                                             ByRef sError As String) As Boolean


        Const sPROC As String = "dbsMXODBC_UpdateDataSetMulti"

        Dim bSuccess As Boolean = False
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim objDataAdapter As OdbcDataAdapter
        Dim objOdbcCmdBuilder As OdbcCommandBuilder
        Dim i As Integer


        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            For i = 0 To iTableCount - 1
                objDataAdapter = New OdbcDataAdapter(sQry(i), sConnect)
                objOdbcCmdBuilder = New OdbcCommandBuilder(objDataAdapter)
                objDataAdapter.Update(dsDataSet, sTableName(i))
                objOdbcCmdBuilder = Nothing
                objDataAdapter = Nothing
            Next
            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' Fills sTableName with one page of the result: Fill skips the first iStartRecord rows and
    ''' keeps at most iMaxRecords after them. For example, a start of 20 with a maximum of 10 keeps
    ''' result rows 21 to 30. The skipped rows are still read from the server and discarded.
    ''' </summary>
    Public Function dbsMXODBC_SelectDataSetWithMaxRecords(ByVal sConnect As String, _
                                   ByVal sSelect As String, _
                                   ByVal sTableName As String, _
                                   ByVal iStartRecord As Integer, _
                                   ByVal iMaxRecords As Integer, _
                                   ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean

        Const sPROC As String = "dbsMXODBC_SelectDataSetWithMaxRecords"

        Dim bSuccess As Boolean = False
        Dim objOdbcConnection As OdbcConnection = Nothing
        Dim ObjOdbcCommand As OdbcCommand
        Dim objDataAdapter As OdbcDataAdapter
        Dim dsRetDataSet As DataSet = Nothing

        Try
            objOdbcConnection = New OdbcConnection(sConnect)
            ObjOdbcCommand = New OdbcCommand(sSelect, objOdbcConnection)
            'Changed Commandtimeout to 10min from its default value.
            ObjOdbcCommand.CommandTimeout = 600
            objDataAdapter = New OdbcDataAdapter(ObjOdbcCommand)
            dsRetDataSet = New DataSet("DataSetName")
            '   Open Connections
            objOdbcConnection.Open()

            ' A maximum of 0 keeps every row after the start position, and a start past the end of
            ' the result leaves the table empty while still returning True.
            objDataAdapter.Fill(dsRetDataSet, iStartRecord, iMaxRecords, sTableName)
            bSuccess = True
        Catch e As OdbcException
            sError = DisplayADOErrors(e)
        Catch ex As Exception
            sError = sErrorString & sPROC & ": " & ex.ToString()
        Finally
            If Not objOdbcConnection Is Nothing Then
                If objOdbcConnection.State = ConnectionState.Open Then
                    objOdbcConnection.Close()
                End If
            End If

            If Not dsRetDataSet Is Nothing Then
                dsDataSet = dsRetDataSet
            End If
        End Try

        Return bSuccess

    End Function

End Class
