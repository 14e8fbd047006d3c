' Wraps each operation of the MXOleDBDataServer data layer (plain, paged and multi-table selects
' into a DataSet, non-query execution, dataset updates, stored procedures and inserts) behind
' Boolean functions that report failures through a ByRef error string. Every public function
' follows the same sequence: clear sError, create a fresh data-layer instance, forward the
' arguments unchanged, catch any exception into a prefixed message, dispose the instance, then
' append the data layer's own error text. No state is shared between calls, because each call
' builds and disposes its own data-layer object. Only an OleDbConnection passed by the caller to
' the overloads that accept one can span several calls.
Imports System.Data.OleDb
Imports MXOleDBDataServer
''' <summary>
''' Inherits Component so it can sit on a designer surface. It holds no fields beyond the designer's
''' components container, so one instance can serve any number of calls in any order.
''' </summary>
Public Class MXOleDBServer
    Inherits System.ComponentModel.Component

    'List database records and return in a dataset
    Const sModuleErrorString As String = "MXOleDBServer: Proc: "

    '1/18/08 -  New function added to allow for reporting
    '           The connection will be passed to these functions as they will be called
    '           multiple times for reports.  In prior versions instances of the connection were closed
    '           when instead the same connection should be used to avoid exceptions
    Public Function svrMXOleDB_ListAll(ByVal sConnect As String, _
                                              ByVal sSQL As String, _
                                              ByVal sTableName As String, _
                                              ByRef dsDataSet As Data.DataSet, _
                                              ByRef sError As String) As Boolean
        ' A new data-layer object per call means nothing carries over from a previous call. It is
        ' disposed in Finally whether the select succeeds or throws.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        ' Kept separate from sError so the data layer's own message can be merged after any
        ' exception text instead of overwriting it.
        Dim sExecuteError As String = String.Empty
        ' Starts False and is changed only by a data-layer call that completes, so if that call
        ' throws, the function returns False.
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE_CHANGE
        sError = ""

        ' Only the data-layer call is inside the Try. The constructor above is outside it, so a
        ' failure while creating objDBAccess reaches the caller as an exception rather than as
        ' sError text.
        Try
            ' The data layer's Boolean is returned as it is, and this wrapper never inspects
            ' dsDataSet to decide success. Because dsDataSet is ByRef here and in the call, the
            ' data layer may hand back a different DataSet object than the one passed in.
            bReturnCode = objDBAccess.dbsMXOleDB_SelectDataSet(sConnect, sSQL, _
                                                                sTableName, _
                                                                dsDataSet, sExecuteError)

        Catch ex As Exception
            ' ex.ToString includes the exception type, message and stack trace, so the text can be
            ' long. For example, a thrown exception gives "MXOleDBServer: Proc: svrListAll: "
            ' followed by that text. Both ListAll overloads use the same tag, so the message does
            ' not show which overload failed.
            sError = String.Concat(sModuleErrorString, "svrListAll: ", ex.ToString)
        Finally
            ' Runs on both paths, and objDBAccess is never Nothing here because it was created
            ' before the Try.
            objDBAccess.Dispose()
            objDBAccess = Nothing
            ' Merge rule used by every function: if only the data layer reported an error, sError
            ' is exactly sExecuteError with no module prefix; if both are set, they are joined by
            ' one space, exception text first. For example, exception text "A" and data-layer text
            ' "B" give "A B", while no exception and "B" give "B".
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        ' Callers should treat False as failure and read sError for details. sError can still be
        ' empty on False if the data layer returned False without setting a message.
        Return bReturnCode

    End Function

    ''' <summary>
    ''' Overload for callers that keep one connection across several selects. dbConnection is passed
    ''' ByRef straight through, so any connection the data layer assigns is visible to the caller.
    ''' This method's own code makes no call on dbConnection.
    ''' </summary>
    Public Function svrMXOleDB_ListAll(ByVal sConnect As String, _
                                             ByVal sSQL As String, _
                                             ByVal sTableName As String, _
                                             ByRef dsDataSet As Data.DataSet, _
                                             ByRef sError As String, _
                                             ByRef dbConnection As OleDbConnection) As Boolean
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE_CHANGE
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_SelectDataSet(sConnect, sSQL, _
                                                                sTableName, _
                                                                dsDataSet, sExecuteError, dbConnection)

        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrListAll: ", ex.ToString)
        Finally
            ' This method itself releases only objDBAccess and leaves the caller's dbConnection to
            ' the caller.
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    ''' <summary>
    ''' Same flow as svrMXOleDB_ListAll but routed to the data layer's _NoMSA select. Any difference
    ''' in behaviour lives in that data-layer method, not in this wrapper.
    ''' </summary>
    Public Function svrMXOleDB_ListAll_NoMSA(ByVal sConnect As String, _
                                          ByVal sSQL As String, _
                                          ByVal sTableName As String, _
                                          ByRef dsDataSet As Data.DataSet, _
                                          ByRef sError As String) As Boolean
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE CHANGE
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_SelectDataSet_NoMSA(sConnect, sSQL, _
                                                                sTableName, _
                                                                dsDataSet, sExecuteError)

        Catch ex As Exception
            ' The tag here is "svrListAll_NoMSA : ", with a space before the colon, unlike the
            ' other tags.
            sError = String.Concat(sModuleErrorString, "svrListAll_NoMSA : ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    ''' <summary>
    ''' Runs a statement that returns no rows. There is no DataSet or row-count output, so the
    ''' Boolean from dbsMXOleDB_ExecQuery is the only success signal.
    ''' </summary>
    Public Function svrMXOleDB_Execute(ByVal sConnect As String, _
                                              ByVal sSQL As String, _
                                              ByRef sError As String) As Boolean
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - initialize change
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_ExecQuery(sConnect, sSQL, sExecuteError)
        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_Execute: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function
    '1-18-08 Added function for passing a new connection
    '        Reason why added and not an optional argument, is that some code uses this function and passes the SQL
    '        error string as the last argument
    Public Function svrMXOleDB_Execute(ByVal sConnect As String, _
                                             ByVal sSQL As String, _
                                             ByRef sError As String, _
                                             ByRef dbConnection As OleDbConnection) As Boolean
        ' Connection-sharing counterpart of the Execute overload above. All other arguments are
        ' handled the same way, and both overloads use the same "svrMXOleDB_Execute: " tag in
        ' sError.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - initialize change
        sError = ""

        Try
            ' dbConnection goes ByRef to ExecQuery, so several statements can run on one
            ' connection the caller keeps.
            bReturnCode = objDBAccess.dbsMXOleDB_ExecQuery(sConnect, sSQL, sExecuteError, dbConnection)
        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_Execute: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function
    'Update an SQL query with a dataset
    Public Function svrMXOleDB_Update(ByVal sConnect As String, _
                                     ByVal sQry As String, _
                                     ByVal sTableName As String, _
                                     ByVal dsDataSet As DataSet, _
                                     ByRef sError As String) As Boolean
        ' dsDataSet is taken ByVal, but a DataSet is a reference type. The data layer therefore
        ' works on the caller's own DataSet object, and row changes it makes are seen by the
        ' caller; it simply cannot substitute a different DataSet.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE_CHANGE
        sError = ""

        Try
            ' sQry and sTableName are forwarded without checks. How they are used to write rows
            ' back is decided entirely by dbsMXOleDB_UpdateDataSet.
            bReturnCode = objDBAccess.dbsMXOleDB_UpdateDataSet(sConnect, sQry, _
            sTableName, dsDataSet, sExecuteError)
        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_Update: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    'List database records and return in a dataset
    Public Function svrMXOleDB_SProc(ByVal sConnect As String, _
                                             ByVal sSP As String, _
                                             ByVal iPRMCount As Integer, _
                                             ByVal sPRM() As String, _
                                             ByVal sPRMValue() As String, _
                                             ByVal sTableName As String, _
                                             ByRef dsDataSet As DataSet, _
                                             ByRef sError As String) As Boolean
        ' iPRMCount, sPRM and sPRMValue are forwarded unchecked, so the caller must keep the count
        ' and the two arrays in agreement.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE CHANGE
        sError = ""

        Try
            ' The parameter count and the two arrays go through in the same order as received.
            ' dsDataSet is ByRef, so the data layer may return a new DataSet for the procedure's
            ' results.
            bReturnCode = objDBAccess.dbsMXOleDB_SProc(sConnect, sSP,
            iPRMCount, sPRM, sPRMValue, sTableName, dsDataSet, sExecuteError)
        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_SProc: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    'Run an append query against the database
    Public Function svrMXOleDB_Insert(ByVal sConnect As String, _
                                    ByVal sSQL As String, _
                                    ByRef sID As String, _
                                    ByRef sError As String) As Boolean
        ' sID is ByRef in both this signature and the call, so any value the data layer assigns
        ' reaches the caller unchanged. This method never reads or checks sID.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZ CHANGE
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_Insert(sConnect, sSQL, sID, sExecuteError)
        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_Insert: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    'List database records and return in a dataset - used for multiple tables
    Public Function svrMXOleDB_SelectDataSetMulti(ByVal sConnect As String, _
                                             ByVal sSQL() As String, _
                                             ByVal sTableName() As String, _
                                             ByVal iTableCount As Integer, _
                                             ByRef dsDataSet As Data.DataSet, _
                                             ByRef sError As String) As Boolean
        ' The sSQL and sTableName arrays travel with iTableCount unchecked, so the caller must
        ' keep the count and both arrays consistent, just as with the stored-procedure wrapper.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE CHANGE
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_SelectDataSetMulti(sConnect, sSQL, sTableName, iTableCount, _
                                                                dsDataSet, sExecuteError)

        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_SelectDataSetMulti: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    'Update a dataset/ sql query - used for multiple tables
    Public Function svrMXOleDB_UpdateDataSetMulti(ByVal sConnect As String, _
                                     ByVal sQry() As String, _
                                     ByVal sTableName() As String, _
                                     ByVal iTableCount As Integer, _
                                     ByVal dsDataSet As DataSet, _
                                     ByRef sError As String) As Boolean
        ' Multi-table counterpart of svrMXOleDB_Update. dsDataSet is ByVal there too, and sQry,
        ' sTableName and iTableCount are passed together to the data layer.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - INITIALIZE_CHANGE
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_UpdateDataSetMulti(sConnect, sQry, _
                                    sTableName, iTableCount, dsDataSet, sExecuteError)
        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_UpdateDataSetMulti: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

    'List database records and return in a dataset
    Public Function svrMXOleDB_ListAllWithMaxRecords(ByVal sConnect As String, _
                                              ByVal sSQL As String, _
                                              ByVal sTableName As String, _
                                              ByVal iStartRecord As Integer, _
                                              ByVal iMaxRecords As Integer, _
                                              ByRef dsDataSet As Data.DataSet, _
                                              ByRef sError As String) As Boolean
        ' iStartRecord and iMaxRecords are forwarded untouched to
        ' dbsMXOleDB_SelectDataSetWithMaxRecords. This wrapper applies no range checks, so zero or
        ' negative values reach the data layer as given.
        Dim objDBAccess As MXOleDBDataServer.MXOleDBDataServer = New MXOleDBDataServer.MXOleDBDataServer
        Dim sExecuteError As String = String.Empty
        Dim bReturnCode As Boolean = False
        '12/20/12 - NITIALIZE CHANGE
        sError = ""

        Try
            bReturnCode = objDBAccess.dbsMXOleDB_SelectDataSetWithMaxRecords(sConnect, sSQL, _
                                                                sTableName, iStartRecord, iMaxRecords, _
                                                                dsDataSet, sExecuteError)

        Catch ex As Exception
            sError = String.Concat(sModuleErrorString, "svrMXOleDB_ListAllWithMaxRecords: ", ex.ToString)
        Finally
            objDBAccess.Dispose()
            objDBAccess = Nothing
            If sExecuteError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sExecuteError
            End If
        End Try

        Return bReturnCode

    End Function

#Region " Component Designer generated code "

    ''' <summary>
    ''' Only sets up the designer container. No database work happens until one of the functions
    ''' above is called.
    ''' </summary>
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
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

End Class
