Option Strict Off
Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' Data-access component for SQL Server. Every public call reports failure through a False return
''' or Nothing together with readable text in sError, instead of letting an exception reach the
''' caller. Overloads that take a connection string open and close their own connection. Overloads
''' that take a connection or transaction leave both to the caller.
''' </summary>
Public Class MXDataServer
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' Prefix for non-SQL errors, followed by the method name. For example: "MXDataServer: Proc:
    ''' dbsMX_Insert: " and then the exception text.
    ''' </summary>
    Private Const sErrorString As String = "MXDataServer: Proc: "

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Public Function dbsMX_SelectDataSet(ByVal sConnect As String, _
                                        ByVal sSelect As String, _
                                        ByVal sTableName As String, _
                                        ByRef dsDataSet As DataSet, _
                                        ByRef sError As String) As Boolean

        ' sError is written only on failure and never cleared on success, so callers should reset
        ' it before the call and test the returned flag first.
        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, oDataConnection)
            ' 20 * 60 = 1200 seconds.
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            ' Add creates columns for the result but no key information, so the table has no
            ' PrimaryKey.
            oDataAdapt.MissingSchemaAction = MissingSchemaAction.Add

            'Open the connection
            oDataConnection.Open()

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                sTableName)

            ' Set only after Fill completes, so any exception leaves the result False.
            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSet: " & GenExcept.ToString()

        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            ' The data set is handed back even when the fill fails after it was created, so on
            ' failure the caller may receive an empty or partly filled data set. The caller's
            ' reference is replaced only if creation was reached.
            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_SelectDataSet(ByVal sConnect As String, _
                                        ByVal sSelect As String, _
                                        ByVal sTableName As String, _
                                        ByRef dsDataSet As DataSet, _
                                        ByRef sError As String, _
                                        ByVal fillPrimaryKey As Boolean) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, oDataConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            ' Add a PrimaryKey
            If (fillPrimaryKey) Then
                ' AddWithKey also reads key information from the server, so the new table gets its
                ' PrimaryKey set and supports Rows.Find. Add brings in columns only.
                oDataAdapt.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Else
                oDataAdapt.MissingSchemaAction = MissingSchemaAction.Add
            End If


            'Open the connection
            oDataConnection.Open()

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSet: " & GenExcept.ToString()

        Finally
            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If
        End Try

        Return bSuccess

    End Function

    'Use the transaction connection object, without the need to instantiate a new object. Need to pass the passed transaction object to the command object Transaction property to be part of the transaction.
    Public Function dbsMX_SelectDataSet(ByVal myConnection As SqlConnection, _
                                        ByRef myTransaction As SqlTransaction, _
                                        ByVal sConnect As String, _
                                        ByVal sSelect As String, _
                                        ByVal sTableName As String, _
                                        ByRef dsDataSet As DataSet, _
                                        ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, myConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes
            ' A command on a connection with an open local transaction must be enlisted in it, or
            ' SqlClient refuses to run it. myConnection must already be open, because this
            ' overload never opens or closes it. The caller owns both objects.
            oDataCommand.Transaction = myTransaction 'Add the command to the specified transaction

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            oDataAdapt.MissingSchemaAction = MissingSchemaAction.Add

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSet: " & GenExcept.ToString()

        Finally

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_SelectDataSet(ByVal sConnect As String, _
                                        ByVal sSelect As String, _
                                        ByVal sTableName As String, _
                                        ByRef dsDataSet As DataSet, _
                                        ByRef sError As String, _
                                        ByVal TimeOutMinutes As Integer) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, oDataConnection)
            ' Minutes are converted to seconds. For example, 5 becomes 300. A value of 0 removes
            ' the limit, a negative value makes SqlCommand reject it, and a value above about 35.7
            ' million overflows Integer. Both of those errors are reported through the general
            ' catch.
            oDataCommand.CommandTimeout = TimeOutMinutes * 60 'Passed timeout in minutes to seconds.

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            oDataAdapt.MissingSchemaAction = MissingSchemaAction.Add

            'Open the connection
            oDataConnection.Open()

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSet: " & GenExcept.ToString()

        Finally
            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If
        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_SelectDataSet(ByVal sConnect As String, _
                                        ByVal sSelect As String, _
                                        ByVal sTableName As String, _
                                        ByRef dsDataSet As DataSet, _
                                        ByRef sError As String, _
                                        ByRef dbConnection As SqlConnection) As Boolean

        Dim bSuccess As Boolean = False
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'If there was no connection object passed or instantiated then create one.
            If dbConnection Is Nothing Then
                dbConnection = New SqlClient.SqlConnection(sConnect)
            End If
            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, dbConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            oDataAdapt.MissingSchemaAction = MissingSchemaAction.Add

            'Open the connection
            If dbConnection.State <> ConnectionState.Open Then
                dbConnection.Open()
            End If

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSet: " & GenExcept.ToString()

        Finally

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_Insert(ByVal sConnect As String, _
                                 ByVal sSelect As String, _
                                 ByRef sID As String, _
                                 ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, oDataConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            'Open the connection
            oDataConnection.Open()

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                "TableName")

            'get table ID
            Dim oRow As System.Data.DataRow
            ' The statement must return a row set. sID takes column 0 of the last row returned. If
            ' no rows come back, sID keeps the value the caller passed in. If no result set comes
            ' back, the table is absent and the general catch turns the lookup into a failure,
            ' even though the statement has already run.
            For Each oRow In dsDataSetTemp.Tables("TableName").Rows
                sID = oRow(0).ToString
            Next

            ' Set only after the ID loop, so a failure while reading the ID also reports False.
            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_Insert: " & GenExcept.ToString()

        Finally
            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            If Not dsDataSetTemp Is Nothing Then
                dsDataSetTemp = Nothing
            End If

        End Try

        Return bSuccess

    End Function

    'Use the transaction connection object, without the need to instantiate a new object. Need to pass the passed transaction object to the command object Transaction property to be part of the transaction.
    Public Function dbsMX_Insert(ByVal myConnection As SqlConnection, _
                             ByRef myTransaction As SqlTransaction, _
                             ByVal sSelect As String, _
                             ByRef sID As String, _
                             ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, myConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes
            ' A command on a connection with an open local transaction must be enlisted in it, or
            ' SqlClient refuses to run it. myConnection must already be open and stays open.
            ' Commit or rollback is left to the caller.
            oDataCommand.Transaction = myTransaction 'Add the command to the specified transaction

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                "TableName")

            'get table ID
            Dim oRow As System.Data.DataRow
            ' The statement must return a row set. sID takes column 0 of the last row, and it is
            ' left unchanged when no rows are returned.
            For Each oRow In dsDataSetTemp.Tables("TableName").Rows
                sID = oRow(0).ToString
            Next

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_Insert: " & GenExcept.ToString()

        Finally

            If Not dsDataSetTemp Is Nothing Then
                dsDataSetTemp = Nothing
            End If

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_SelectDataSetMulti(ByVal sConnect As String, _
                                             ByVal sSelect() As String, _
                                             ByVal sTableName() As String, _
                                             ByVal iTableCount As Integer, _
                                             ByRef dsDataSet As DataSet, _
                                             ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Open the connection
            oDataConnection.Open()

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            ' All selects share the one connection opened above, and tables are filled in array
            ' order. When iTableCount is 0, an empty data set is returned with True. If a select
            ' fails, the tables already filled are still returned through dsDataSet.
            For i As Integer = 0 To iTableCount - 1
                'Instantiate a sql command object
                oDataCommand = New SqlClient.SqlCommand(sSelect(i), oDataConnection)
                oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes

                'Configure the SqlDataAdapter
                oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

                oDataAdapt.Fill( _
                    dsDataSetTemp, _
                    sTableName(i))

                'Make sure we release these objects
                oDataCommand = Nothing
                oDataAdapt = Nothing
            Next

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSetMulti: " & GenExcept.ToString()

        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If

        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Builds one line per SqlError, separated by CR LF, under a header naming the source. For
    ''' example: "Error generated by object X", then "Index #0 - Error: ...". Every error the server
    ''' raised is listed, not only the first.
    ''' </summary>
    Public Function DisplayADOErrors(ByVal mySQLException As SqlClient.SqlException) As String

        Dim myCounter As Integer
        Dim strReturn As String = String.Empty
        Dim delimit As String = Chr(13) & Chr(10)

        strReturn = "Error generated by object " & mySQLException.Source.ToString()

        For myCounter = 0 To mySQLException.Errors.Count - 1
            strReturn = strReturn & _
                    delimit & _
                    "Index #" & myCounter.ToString() & " - " & _
                    "Error: " & mySQLException.Errors(myCounter).ToString()
        Next

        Return strReturn

    End Function

    Public Function SQLEncode(ByVal ls As String) As String

        Dim lc As Integer

        ' In Visual Basic Nothing compares equal to "", so both an empty string and Nothing are
        ' returned unchanged.
        If ls = "" Then
            Return (ls)
        End If

        ' Doubles every single quote so the text can sit inside a quoted SQL literal. For example,
        ' a'b'c becomes a''b''c: the first quote is found at 2 and doubled, and the search resumes
        ' at 4 and finds the next at 5.
        lc = InStr(ls, "'")
        While lc > 0
            ls = Mid(ls, 1, lc - 1) & "''" & Mid(ls, lc + 1)
            ' The search restarts two characters on, past the pair just written, so a doubled
            ' quote is never doubled again.
            lc = InStr(lc + 2, ls, "'")
        End While
        Return (ls)

    End Function

    Public Function dbsMX_ExecQuery(ByVal sConnect As String, _
                                    ByVal sQry As String, _
                                    ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            Dim oDataCommand As SqlClient.SqlCommand = _
                New SqlClient.SqlCommand(sQry, oDataConnection)

            ' 40 * 60 = 2400 seconds, twice the limit used for selects.
            oDataCommand.CommandTimeout = 40 * 60 'change timeout to 40 min

            'Open the connection
            oDataConnection.Open()

            oDataCommand.ExecuteNonQuery()

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_ExecQuery: " & GenExcept.ToString()

        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Returns a data set of every result set from sQry. On failure it returns Nothing and sets
    ''' sError, so callers must test the result for Nothing.
    ''' </summary>
    Public Function dbsMX_ExecQueryDataset(ByVal sConnect As String, _
                                ByVal sQry As String, _
                                ByRef sError As String) As DataSet
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing

        Try
            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            Dim oDataCommand As SqlClient.SqlCommand = _
                New SqlClient.SqlCommand(sQry, oDataConnection)

            oDataCommand.CommandTimeout = 40 * 60 'change timeout to 40 min

            'Open the connection
            oDataConnection.Open()

            Dim da As New SqlClient.SqlDataAdapter()
            da.SelectCommand = oDataCommand

            Dim ds As New DataSet()
            ' Filling without a table name names the tables Table, Table1 and so on, one for each
            ' result set the query returns.
            da.Fill(ds)
            Return ds

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)
        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_ExecQuery: " & GenExcept.ToString()
        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If
        End Try

    End Function
    'Use the transaction connection object, without the need to instantiate a new object. Can pass and transaction to the command object Transaction property to ad to a transaction.
    Public Function dbsMX_ExecQuery(ByVal myConnection As SqlConnection, _
                                ByRef myTransaction As SqlTransaction, _
                                ByVal sQry As String, _
                                ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False

        Try

            'Instantiate a sql command object
            Dim oDataCommand As SqlClient.SqlCommand = _
                New SqlClient.SqlCommand(sQry, myConnection)

            oDataCommand.CommandTimeout = 40 * 60 'change timeout to 40 min
            ' A command on a connection with an open local transaction must be enlisted in it, or
            ' SqlClient refuses to run it. The caller opens, commits and closes.
            oDataCommand.Transaction = myTransaction 'Add the command to the specified transaction

            oDataCommand.ExecuteNonQuery()

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_ExecQuery: " & GenExcept.ToString()

        Finally

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_ExecQuery(ByVal sConnect As String, _
                                    ByVal sQry As String, _
                                    ByRef sError As String, _
                                    ByRef dbConnection As SqlConnection) As Boolean

        Dim bSuccess As Boolean = False

        Try

            'If a connection is not passed or instantiated create one
            If dbConnection Is Nothing Then
                dbConnection = New SqlClient.SqlConnection(sConnect)
            End If

            'Instantiate a sql command object
            Dim oDataCommand As SqlClient.SqlCommand = _
                New SqlClient.SqlCommand(sQry, dbConnection)

            oDataCommand.CommandTimeout = 40 * 60 'change timeout to 40 min

            'Open the connection
            If dbConnection.State <> ConnectionState.Open Then
                dbConnection.Open()
            End If

            oDataCommand.ExecuteNonQuery()

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_ExecQuery: " & GenExcept.ToString()

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_ExecQuery(ByVal sConnect As String, _
                                    ByVal sQry As String, _
                                    ByRef sError As String, _
                                    ByVal TimeOutMinutes As Integer) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            Dim oDataCommand As SqlClient.SqlCommand = _
                New SqlClient.SqlCommand(sQry, oDataConnection)

            ' Minutes are converted to seconds. For example, 15 becomes 900. 0 means no limit, and
            ' a negative or overflowing value fails into the general catch.
            oDataCommand.CommandTimeout = TimeOutMinutes * 60 'Passed timeout in minutes to seconds.

            'Open the connection
            oDataConnection.Open()

            oDataCommand.ExecuteNonQuery()

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_ExecQuery: " & GenExcept.ToString()

        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Runs a stored procedure on its own connection and fills its first result set into
    ''' sTableName. The same hand-back rules as the select methods apply.
    ''' </summary>
    Public Function dbsMX_SProc(ByVal sConnect As String, _
                                ByVal sSP As String, _
                                ByVal iPRMCount As Integer, _
                                ByVal sPRM() As String, _
                                ByVal sPRMValue() As String, _
                                ByVal sTableName As String, _
                                ByRef dsDataSet As DataSet, _
                                ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand
        Dim oPRM As SqlClient.SqlParameter
        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try

            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSP, oDataConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes
            ' sSP is the procedure name, not SQL text.
            oDataCommand.CommandType = CommandType.StoredProcedure

            Dim i As Integer
            ' sPRM and sPRMValue are parallel arrays with at least iPRMCount entries. Every value
            ' is sent as a string, and SqlClient infers the parameter type from it. Names are used
            ' as given, so they should carry the @ prefix.
            For i = 0 To iPRMCount - 1
                oPRM = New SqlClient.SqlParameter
                oPRM.ParameterName = sPRM(i)
                oPRM.Value = sPRMValue(i)
                oDataCommand.Parameters.Add(oPRM)
                oPRM = Nothing
            Next i


            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")


            'Open the connection
            oDataConnection.Open()

            oDataAdapt.Fill( _
                dsDataSetTemp, _
                sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SProc: " & GenExcept.ToString()

        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If

        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Writes the pending changes of one table back to the database and returns True only if every
    ''' row was written.
    ''' </summary>
    Public Function dbsMX_UpdateDataSet(ByVal sConnect As String, _
                                        ByVal sQry As String, _
                                        ByVal sTableName As String, _
                                        ByVal dsDataSet As DataSet, _
                                        ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing

        Try


            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Configure the SqlDataAdapter

            Dim oDataAdapt As SqlClient.SqlDataAdapter = _
                New SqlClient.SqlDataAdapter(sQry, sConnect)

            ' The command builder must stay alive until Update runs, because it supplies the
            ' insert, update and delete commands on demand. sQry must select from one table that
            ' has a primary key or unique column, or the builder cannot generate update and delete
            ' commands.
            Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(oDataAdapt)
            ' Update uses its own connection, built from sConnect, and opens and closes it itself.
            ' oDataConnection is never opened, so the close in Finally finds nothing open. Only
            ' rows of sTableName that were added, changed or deleted are written.
            oDataAdapt.Update(dsDataSet, sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception


            'Return the error page to the component consumer
            sError = GenExcept.ToString


        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

        End Try

        Return bSuccess

    End Function

    Public Function dbsMX_UpdateDataSetMulti(ByVal sConnect As String, _
                                             ByVal sQry() As String, _
                                             ByVal sTableName() As String, _
                                             ByVal iTableCount As Integer, _
                                             ByVal dsDataSet As DataSet, _
                                             ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing

        Try
            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Configure the SqlDataAdapter
            Dim oDataAdapt As SqlClient.SqlDataAdapter
            Dim i As Integer
            ' Each table is written in array order, and each Update stands on its own, with no
            ' shared transaction. If a later table fails, rows already written for earlier tables
            ' stay in the database while the method returns False. sQry and sTableName must each
            ' hold at least iTableCount entries.
            For i = 0 To iTableCount - 1
                oDataAdapt = New SqlClient.SqlDataAdapter(sQry(i), sConnect)
                ' Each adapter needs its own builder, created before Update, so that table's
                ' commands are generated from sQry(i).
                Dim cb As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(oDataAdapt)
                oDataAdapt.Update(dsDataSet, sTableName(i))
                oDataAdapt = Nothing
            Next

            bSuccess = True
        Catch SqlAdoError As System.Data.SqlClient.SqlException
            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)
        Catch GenExcept As Exception
            'Return the error page to the component consumer
            sError = GenExcept.ToString
        Finally
            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If
        End Try

        Return bSuccess

    End Function

#Region "SELECTDATASETWITHMAXRECORDS"
    Public Function dbsMX_SelectDataSetWithMaxRecords(ByVal sConnect As String, _
                                ByVal sSelect As String, _
                                ByVal sTableName As String, _
                                ByVal iStartRecord As Integer, _
                                ByVal iMaxRecords As Integer, _
                                ByRef dsDataSet As DataSet, _
                                ByRef sError As String) As Boolean

        Dim bSuccess As Boolean = False
        'Connection object used to access data from the database
        Dim oDataConnection As SqlClient.SqlConnection = Nothing
        'Command object used to access data from the database
        Dim oDataCommand As SqlClient.SqlCommand

        'Data adapter to fill dataset
        Dim oDataAdapt As SqlClient.SqlDataAdapter
        'DataSet object that will save the results
        Dim dsDataSetTemp As DataSet = Nothing

        Try
            'Instantiate a connection object
            oDataConnection = New SqlClient.SqlConnection(sConnect)

            'Instantiate a sql command object
            oDataCommand = New SqlClient.SqlCommand(sSelect, oDataConnection)
            oDataCommand.CommandTimeout = 20 * 60 ' Default Timeout 20 Minutes

            'Configure the SqlDataAdapter
            oDataAdapt = New SqlClient.SqlDataAdapter(oDataCommand)

            'Instantiate dataset to contain results
            dsDataSetTemp = New DataSet("DataSetName")

            'Open the connection
            oDataConnection.Open()

            ' iStartRecord is a zero-based count of rows to skip. For example, a start of 40 and a
            ' maximum of 20 returns rows 41 to 60. Skipped rows are still read from the server, so
            ' large start values cost as much as reading them.
            oDataAdapt.Fill( _
                dsDataSetTemp, _
                iStartRecord, _
                iMaxRecords, _
                sTableName)

            bSuccess = True

        Catch SqlAdoError As System.Data.SqlClient.SqlException

            'Return the error to the component consumer
            sError = DisplayADOErrors(SqlAdoError)

        Catch GenExcept As Exception

            'Return the error page to the component consumer
            sError = sErrorString & "dbsMX_SelectDataSetWithMaxRecords: " & GenExcept.ToString()

        Finally

            'Close the connection if it is open
            If Not oDataConnection Is Nothing AndAlso oDataConnection.State = ConnectionState.Open Then
                oDataConnection.Close()
            End If

            If Not dsDataSetTemp Is Nothing Then
                dsDataSet = dsDataSetTemp
            End If

        End Try

        Return bSuccess

    End Function
#End Region

End Class
