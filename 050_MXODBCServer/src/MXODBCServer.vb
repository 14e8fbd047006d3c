Option Strict On
Option Explicit On 

Imports System.Data
Imports MXODBCDataServer

Public Class MXODBCServer
    '************************************************************************************************
    'MODULE NAME:   MXODBCServer
    'MODULE DESC:   This module handles all interface between the Client UI Layer and the
    '               Data Server Components.
    '************************************************************************************************
    Inherits System.ComponentModel.Component
    ''' <summary>
    ''' Prefix for messages built from caught exceptions. With the label added in each Catch, a
    ''' failure in svrMXODBC_ListAll reads "MXODBCServer: Proc: svrListAll: " followed by the
    ''' exception text.
    ''' </summary>
    Const sModuleErrorString As String = "MXODBCServer: Proc: "
#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' Every public method below follows the same pattern. The result starts False and sError
    ''' starts empty. The data server call runs inside a Try, and any message it reports is added to
    ''' sError afterwards. dsDataSet is ByRef here, so the caller's variable may be replaced by
    ''' whatever the data server hands back.
    ''' </summary>
    Public Function svrMXODBC_ListAll(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
        'PURPOSE: Create the dataset that is based upon the sSQL.
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_ListAll As Boolean
        Dim sODBCError As String = String.Empty


        svrdsODBC_ListAll = False
        ' sError is ByRef, so it is cleared first. Otherwise a message left from an earlier call
        ' would reach the caller on success.
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to retrieve the Dataset.
            svrdsODBC_ListAll = dsODBC.dbsMXODBC_SelectDataSet(sConnect, sSQL, sTableName, dsDataSet, sODBCError)

        Catch pException As Exception
            ' If the call throws, the assignment never happens, so the method returns False with
            ' this text.
            sError = sModuleErrorString & "svrListAll: " & pException.ToString
        Finally
            dsODBC = Nothing
            ' Runs whether or not the call threw, so a message the data server set before failing
            ' is kept. When both exist, sError holds the exception text, one space, then the data
            ' server message.
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        ' True only when the data server call returned True without throwing. A True result can
        ' still come with a message in sError.
        Return svrdsODBC_ListAll

    End Function
    ''' <summary>
    ''' Same pattern as svrMXODBC_ListAll, calling the NoMSA variant of the select.
    ''' </summary>
    Public Function svrMXODBC_ListAll_NoMSA(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
        'PURPOSE: Create the dataset that is based upon the sSQL.
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_ListAll_NoMSA As Boolean
        Dim sODBCError As String = String.Empty


        svrdsODBC_ListAll_NoMSA = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to retrieve the Dataset.
            svrdsODBC_ListAll_NoMSA = dsODBC.dbsMXODBC_SelectDataSet_NoMSA(sConnect, sSQL, sTableName, dsDataSet, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrListAll_NoMSA : " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_ListAll_NoMSA

    End Function
    ''' <summary>
    ''' Runs a statement that returns no dataset, and the result is only what dbsMXODBC_ExecQuery
    ''' reports.
    ''' </summary>
    Public Function svrMXODBC_Execute(ByVal sConnect As String, ByVal sSQL As String, ByRef sError As String) As Boolean
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_Execute As Boolean
        Dim sODBCError As String = String.Empty

        svrdsODBC_Execute = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to execute the query.
            svrdsODBC_Execute = dsODBC.dbsMXODBC_ExecQuery(sConnect, sSQL, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_Execute: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_Execute

    End Function
    ''' <summary>
    ''' dsDataSet is ByVal, so the data server can change the rows in the caller's dataset but
    ''' cannot replace the caller's reference.
    ''' </summary>
    Public Function svrMXODBC_Update(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, ByVal dsDataSet As DataSet, ByRef sError As String) As Boolean
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_Update As Boolean
        Dim sODBCError As String = String.Empty

        svrdsODBC_Update = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to update the Dataset.
            svrdsODBC_Update = dsODBC.dbsMXODBC_UpdateDataSet(sConnect, sQry, sTableName, dsDataSet, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_Update: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_Update

    End Function

    ''' <summary>
    ''' The parameter count and both arrays are passed through without being checked against each
    ''' other here, so matching them is left to the data server.
    ''' </summary>
    Public Function svrMXODBC_SProc(ByVal sConnect As String, ByVal sSP As String, ByVal iPRMCount As Integer, ByVal sPRM() As String, ByVal sPRMValue() As String, ByVal sTableName As String, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_SProc As Boolean
        Dim sODBCError As String = String.Empty

        svrdsODBC_SProc = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to retrieve the Dataset.
            svrdsODBC_SProc = dsODBC.dbsMXODBC_SProc(sConnect, sSP, iPRMCount, sPRM, sPRMValue, sTableName, dsDataSet, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_SProc: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_SProc

    End Function

    ''' <summary>
    ''' sID is ByRef so the value the data server writes for the inserted record reaches the caller.
    ''' </summary>
    Public Function svrMXODBC_Insert(ByVal sConnect As String, ByVal sSQL As String, ByRef sID As String, ByRef sError As String) As Boolean
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_Insert As Boolean
        Dim sODBCError As String = String.Empty

        svrdsODBC_Insert = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to insert the record.
            svrdsODBC_Insert = dsODBC.dbsMXODBC_Insert(sConnect, sSQL, sID, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_Insert: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_Insert

    End Function

    ''' <summary>
    ''' sSQL and sTableName are used as parallel arrays, and iTableCount is passed through without
    ''' being checked against their lengths.
    ''' </summary>
    Public Function svrMXODBC_SelectDataSetMulti(ByVal sConnect As String, ByVal sSQL() As String, ByVal sTableName() As String, ByVal iTableCount As Integer, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
        'PURPOSE: Create the dataset that is based upon the sSQL.
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_SelectDataSetMulti As Boolean
        Dim sODBCError As String = String.Empty


        svrdsODBC_SelectDataSetMulti = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to retrieve the Dataset.
            svrdsODBC_SelectDataSetMulti = dsODBC.dbsMXODBC_SelectDataSetMulti(sConnect, sSQL, sTableName, iTableCount, dsDataSet, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_SelectDataSetMulti: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_SelectDataSetMulti

    End Function

    ''' <summary>
    ''' Counterpart of svrMXODBC_SelectDataSetMulti for saving changes, and the same parallel-array
    ''' rule applies.
    ''' </summary>
    Public Function svrMXODBC_UpdateDataSetMulti(ByVal sConnect As String, ByVal sQry() As String, ByVal sTableName() As String, ByVal iTableCount As Integer, ByVal dsDataSet As DataSet, ByRef sError As String) As Boolean
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_UpdateDataSetMulti As Boolean
        Dim sODBCError As String = String.Empty

        svrdsODBC_UpdateDataSetMulti = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to update the Dataset.
            svrdsODBC_UpdateDataSetMulti = dsODBC.dbsMXODBC_UpdateDataSetMulti(sConnect, sQry, sTableName, iTableCount, dsDataSet, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_UpdateDataSetMulti: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_UpdateDataSetMulti

    End Function

    ''' <summary>
    ''' iStartRecord and iMaxRecords are handed to the data server as given, with no range check
    ''' here.
    ''' </summary>
    Public Function svrMXODBC_ListAllWithMaxRecords(ByVal sConnect As String, ByVal sSQL As String, ByVal sTableName As String, ByVal iStartRecord As Integer, ByVal iMaxRecords As Integer, ByRef dsDataSet As DataSet, ByRef sError As String) As Boolean
        'PURPOSE: Create the dataset that is based upon the sSQL.
        Dim dsODBC As New MXODBCDataServer.MXODBCDataServer
        Dim svrdsODBC_SelectDataSetMaxRecords As Boolean
        Dim sODBCError As String = String.Empty


        svrdsODBC_SelectDataSetMaxRecords = False
        sError = ""

        Try
            ' Calling the ODBC Data Server Component to retrieve the Dataset.
            svrdsODBC_SelectDataSetMaxRecords = dsODBC.dbsMXODBC_SelectDataSetWithMaxRecords(sConnect, sSQL, sTableName, iStartRecord, iMaxRecords, dsDataSet, sODBCError)

        Catch pException As Exception
            sError = sModuleErrorString & "svrMXODBC_ListAllWithMaxRecords: " & pException.ToString
        Finally
            dsODBC = Nothing
            If sODBCError <> "" Then
                If sError <> "" Then sError = sError & " "
                sError = sError & sODBCError
            End If
        End Try

        Return svrdsODBC_SelectDataSetMaxRecords

    End Function

End Class
