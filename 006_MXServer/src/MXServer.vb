' Wraps each MXDataServer.MXDataServer data call (select into a DataSet, execute, update, stored
' procedure, insert, multi-table and paged selects) in a Boolean function with a single error
' string. Every method follows the same steps: it clears sError, makes a new MXDataServer object
' for that one call, passes its arguments through unchanged, and turns any exception into text
' with a module prefix and procedure tag. In Finally, it appends whatever error text the data
' layer returned through its own ByRef string. No state is kept between calls apart from the
' constant prefix, so the methods can be called in any order.
Option Strict Off
Option Explicit On
Imports MXDataServer
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.DataSet
Imports System.Exception

Public Class MXServer
	Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

	''' <summary>
	''' Prefix for all exception text, followed by a per-method tag. For example, an exception in
	''' svrMX_Execute gives "MXServer: Proc: svrMX_Execute: " plus the exception text. Every
	''' svrMX_ListAll overload uses the tag "svrListAll: " instead of its own name.
	''' </summary>
	Private Const sModuleErrorString As String = "MXServer: Proc: "

	Public Sub New()
		MyBase.New()

		'This call is required by the Component Designer.
		InitializeComponent()

	End Sub

	'Required by the Component Designer
	Private components As System.ComponentModel.Container

	'NOTE: The following procedure is required by the Component Designer
	'It can be modified using the Component Designer.  Do not modify it
	'using the code editor.
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
	End Sub

#End Region
'*************************************************
Public Function svrMX_ListAll(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    ' Cleared first so the caller never gets text left over from an earlier call through the same
    ' ByRef variable.
    sError = ""
    ' bSuccess starts False and is only set by a call that finishes. So a thrown exception always
    ' makes the function return False.
    Try
        bSuccess = obj.dbsMX_SelectDataSet(sConnect, sSQL, sTableName, dsDataSet, sSQLError)
    Catch e As Exception
        ' e.ToString() gives the exception type, message and stack trace, not only the message.
        sError = sModuleErrorString & "svrListAll: " & e.ToString()
    Finally
        obj = Nothing
        ' Merges the two error sources with exception text first and one space between. For
        ' example, "MXServer: Proc: svrListAll: X" and a data-layer "Y" become "...X Y". If
        ' nothing was thrown, sError is just "Y". This runs whatever bSuccess is, so a True result
        ' can still come with non-empty sError.
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    ' Returns the data layer's own result, or False if that call threw.
    svrMX_ListAll = bSuccess
End Function

''' <summary>
''' Same as the basic overload, but fillPrimaryKey is passed to the data layer unchanged; what it
''' does there is decided by dbsMX_SelectDataSet.
''' </summary>
Public Function svrMX_ListAll(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String, ByVal fillPrimaryKey As Boolean) As Boolean
	Dim obj As New MXDataServer.MXDataServer
	Dim sSQLError As String = String.Empty
	Dim bSuccess As Boolean = False
	sError = ""
	Try
		bSuccess = obj.dbsMX_SelectDataSet(sConnect, sSQL, sTableName, dsDataSet, sSQLError, fillPrimaryKey)
	Catch e As Exception
		sError = sModuleErrorString & "svrListAll: " & e.ToString()
	Finally
		obj = Nothing
		If sSQLError <> "" Then
			If sError <> "" Then sError = sError & " "
			sError = sError & sSQLError
		End If
	End Try
	svrMX_ListAll = bSuccess
End Function

''' <summary>
''' Runs on a connection and transaction the caller already holds, so the select can share work the
''' caller has not yet committed. dbtrans is ByRef, so any transaction object the data layer sets is
''' visible to the caller afterwards. sConnect is still passed alongside the open connection.
''' </summary>
Public Function svrMX_ListAll(ByVal dbconn As SqlConnection, ByRef dbtrans As SqlTransaction, ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
	Dim obj As New MXDataServer.MXDataServer
	Dim sSQLError As String = String.Empty
	Dim bSuccess As Boolean = False
	sError = ""
	Try
		bSuccess = obj.dbsMX_SelectDataSet(dbconn, dbtrans, sConnect, sSQL, sTableName, dsDataSet, sSQLError)
	Catch e As Exception
		sError = sModuleErrorString & "svrListAll: " & e.ToString()
	Finally
		obj = Nothing
		If sSQLError <> "" Then
			If sError <> "" Then sError = sError & " "
			sError = sError & sSQLError
		End If
	End Try
	svrMX_ListAll = bSuccess
End Function

''' <summary>
''' TimeOutMinutes is forwarded as given. Any conversion to the command's timeout units happens in
''' the data layer.
''' </summary>
Public Function svrMX_ListAll(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String, ByVal TimeOutMinutes As Integer) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_SelectDataSet(sConnect, sSQL, sTableName, dsDataSet, sSQLError, TimeOutMinutes)
    Catch e As Exception
        sError = sModuleErrorString & "svrListAll: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_ListAll = bSuccess
End Function

''' <summary>
''' dbConnection is ByRef, so the connection the data layer uses or opens comes back to the caller
''' for further calls.
''' </summary>
Public Function svrMX_ListAll(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String, ByRef dbConnection As SqlConnection) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_SelectDataSet(sConnect, sSQL, sTableName, dsDataSet, sSQLError, dbConnection)
    Catch e As Exception
        sError = sModuleErrorString & "svrListAll: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_ListAll = bSuccess
End Function

''' <summary>
''' Runs a statement that returns no DataSet through dbsMX_ExecQuery. Success and errors are
''' reported the same way as in the list methods, with the tag "svrMX_Execute: ".
''' </summary>
Public Function svrMX_Execute(ByVal sConnect As String, ByVal sSQL As String, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_ExecQuery(sConnect, sSQL, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Execute: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Execute = bSuccess
End Function

''' <summary>
''' Transaction form of Execute. Since dbtrans is ByRef, the caller sees any change the data layer
''' makes to the transaction reference.
''' </summary>
Public Function svrMX_Execute(ByVal dbconn As SqlConnection, ByRef dbtrans As SqlTransaction, ByVal sSQL As String, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False

    sError = ""
    Try
        bSuccess = obj.dbsMX_ExecQuery(dbconn, dbtrans, sSQL, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Execute: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Execute = bSuccess
End Function

''' <summary>
''' Timeout form of Execute; TimeOutMinutes is passed through without range checks here.
''' </summary>
Public Function svrMX_Execute(ByVal sConnect As String, ByVal sSQL As String, ByRef sError As String, ByVal TimeOutMinutes As Integer) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_ExecQuery(sConnect, sSQL, sSQLError, TimeOutMinutes)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Execute: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Execute = bSuccess
End Function

''' <summary>
''' Connection-returning form of Execute; dbConnection may come back set by the data layer.
''' </summary>
Public Function svrMX_Execute(ByVal sConnect As String, ByVal sSQL As String, ByRef sError As String, ByRef dbConnection As SqlConnection) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_ExecQuery(sConnect, sSQL, sSQLError, dbConnection)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Execute: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Execute = bSuccess
End Function
''' <summary>
''' dsDataSet is ByVal, but a DataSet is a reference type. Any changes dbsMX_UpdateDataSet makes to
''' its tables or row states still reach the caller's object; only the reference itself cannot be
''' replaced. sQry and sTableName are passed with it unchanged.
''' </summary>
Public Function svrMX_Update(ByVal sConnect As String, ByVal sQry As String, _
	ByVal sTableName As String, _
	ByVal dsDataSet As DataSet, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_UpdateDataSet(sConnect, sQry, sTableName, dsDataSet, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Update: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Update = bSuccess
End Function
''' <summary>
''' Parameter names, parameter values and iPRMCount are forwarded as given. Nothing here checks that
''' the two arrays match each other or the count, so that is left to dbsMX_SProc. Results come back
''' in dsDataSet under sTableName.
''' </summary>
Public Function svrMX_SProc(ByVal sConnect As String, ByVal sSP As String, ByVal iPRMCount As Integer, ByVal sPRM() As String, ByVal sPRMValue() As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_SProc(sConnect, sSP, iPRMCount, sPRM, sPRMValue, sTableName, dsDataSet, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_SProc: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_SProc = bSuccess
End Function

''' <summary>
''' sID is ByRef so the data layer can return an identifier for the inserted row. It keeps whatever
''' value the data layer leaves in it, even when the call fails.
''' </summary>
Public Function svrMX_Insert(ByVal sConnect As String, ByVal sSQL As String, ByRef sID As String, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_Insert(sConnect, sSQL, sID, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Insert: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Insert = bSuccess
End Function

''' <summary>
''' Transaction form of Insert. The statement and any returned sID belong to the caller's connection
''' and transaction, and dbtrans may come back changed.
''' </summary>
Public Function svrMX_Insert(ByVal dbconn As SqlConnection, ByRef dbtrans As SqlTransaction, ByVal sSQL As String, ByRef sID As String, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_Insert(dbconn, dbtrans, sSQL, sID, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_Insert: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_Insert = bSuccess
End Function


''' <summary>
''' Loads several queries into one DataSet. sSQL and sTableName are parallel arrays with iTableCount
''' as the entry count, all forwarded unchanged. Any failure, thrown or reported, is folded into the
''' single sError string.
''' </summary>
Public Function svrMX_SelectDataSetMulti(ByVal sConnect As String, ByVal sSQL() As String, ByVal sTableName() As String, ByVal iTableCount As Integer, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_SelectDataSetMulti(sConnect, sSQL, sTableName, iTableCount, dsDataSet, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_SelectDataSetMulti: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_SelectDataSetMulti = bSuccess
End Function

''' <summary>
''' Multi-table counterpart of svrMX_Update. Each sQry entry pairs by position with a sTableName
''' entry, and changes in dsDataSet are written back through dbsMX_UpdateDataSetMulti.
''' </summary>
Public Function svrMX_UpdateDataSetMulti(ByVal sConnect As String, ByVal sQry() As String, ByVal sTableName() As String, ByVal iTableCount As Integer, ByVal dsDataSet As DataSet, ByRef sError As String) As Boolean
    Dim obj As New MXDataServer.MXDataServer
    Dim sSQLError As String = String.Empty
    Dim bSuccess As Boolean = False
    sError = ""
    Try
        bSuccess = obj.dbsMX_UpdateDataSetMulti(sConnect, sQry, sTableName, iTableCount, dsDataSet, sSQLError)
    Catch e As Exception
        sError = sModuleErrorString & "svrMX_UpdateDataSetMulti: " & e.ToString()
    Finally
        obj = Nothing
        If sSQLError <> "" Then
            If sError <> "" Then sError = sError & " "
            sError = sError & sSQLError
        End If
    End Try
    svrMX_UpdateDataSetMulti = bSuccess
End Function
    ''' <summary>
    ''' Paged select: iStartRecord and iMaxRecords are forwarded unchanged to choose which slice of
    ''' the result fills dsDataSet. Their base and limits are set by
    ''' dbsMX_SelectDataSetWithMaxRecords, not checked here.
    ''' </summary>
    Public Function svrMX_ListAllWithMaxRecords(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByVal iStartRecord As Integer, ByVal iMaxRecords As Integer, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
        Dim obj As New MXDataServer.MXDataServer
        Dim sSQLError As String = String.Empty
        Dim bSuccess As Boolean = False
        sError = ""
        Try
            bSuccess = obj.dbsMX_SelectDataSetWithMaxRecords(sConnect, sSQL, sTableName, iStartRecord, iMaxRecords, dsDataSet, sSQLError)
        Catch e As Exception
            sError = sModuleErrorString & "svrMX_ListAllWithMaxRecords: " & e.ToString()
        Finally
            obj = Nothing
            If sSQLError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sSQLError
            End If
        End Try
        svrMX_ListAllWithMaxRecords = bSuccess
    End Function
End Class
