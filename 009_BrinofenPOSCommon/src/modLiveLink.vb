Imports System.Math
Imports System.Net
Imports RENVATEC
Imports RENVATEC.Utilities
Imports RENVATEC.Utilities.ProcessJobs
Imports Brinofen.BusinessObjects
Imports MxClient
Imports MxServer
Imports MxODBCServer
Imports MxOleDBServer
Imports System.Xml
Imports System.IO
Imports RENVATEC.Configuration.ServiceSettings
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Brinofen.BusinessObjects.Schedule

Public Module modLiveLink
    Public Const cProTouchIniFile As String = "C:\touchtec\bin\TMacrox.ini"
    Public CancelFlag As Boolean = False
    ''' <summary>
    ''' RecreateUniqueMachineId deletes this whole subkey, so any value kept under it goes along
    ''' with MachineId.
    ''' </summary>
    Private Const SubKey As String = "SOFTWARE\ObleTia\LiveLink\" ' Works for Windows 32 and 64 bit.
    Private Const MachineId As String = "MachineId"
    Private Const PendingMachineId As String = "PendingMachineId"
    ''' <summary>
    ''' Handed to the server helpers only when Share_DB_Connection is set. CloseSharedConnection
    ''' disposes these and sets them to Nothing.
    ''' </summary>
    Private SharedSQLConection As SqlClient.SqlConnection
    Private SharedOleDBConection As OleDb.OleDbConnection

#Region "MSS Methods"

    ''' <summary>
    ''' The ODBC wrappers use the caller's connection string and never use a shared connection.
    ''' </summary>
    Public Function RENVATECLocalGeneric_ListAll(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, _
                                            ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        RENVATECLocalGeneric_ListAll = sServer.svrMXODBC_ListAll(sConnect, sQry, sTableName, ds, sError)
    End Function
    Public Function RENVATECLocalGeneric_ListAll_MSA(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, _
                                            ByRef ds As DataSet, ByRef sError As String, ByVal bNoMSA As Boolean) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        If bNoMSA = True Then
            RENVATECLocalGeneric_ListAll_MSA = sServer.svrMXODBC_ListAll_NoMSA(sConnect, sQry, sTableName, ds, sError)
        Else
            RENVATECLocalGeneric_ListAll_MSA = sServer.svrMXODBC_ListAll(sConnect, sQry, sTableName, ds, sError)
        End If
    End Function

    Public Function RENVATECLocalGeneric_ListAllWithMaxRecords(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, ByVal iStartRecord As Integer, ByVal iMaxRecords As Integer, _
                                                   ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        RENVATECLocalGeneric_ListAllWithMaxRecords = sServer.svrMXODBC_ListAllWithMaxRecords(sConnect, sQry, sTableName, iStartRecord, iMaxRecords, ds, sError)
    End Function
    Public Function RENVATECLocalGeneric_Execute(ByVal sConnect As String, ByVal sQry As String, ByRef sError As String) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        RENVATECLocalGeneric_Execute = sServer.svrMXODBC_Execute(sConnect, sQry, sError)
    End Function

    Public Function RENVATECLocalGeneric_Update(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, _
                                           ByVal ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        RENVATECLocalGeneric_Update = sServer.svrMXODBC_Update(sConnect, sQry, sTableName, ds, sError)
    End Function

    Public Function RENVATECLocalGeneric_Insert(ByVal sConnect As String, ByVal sQry As String, ByRef sID As String, _
                                           ByRef sError As String) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        RENVATECLocalGeneric_Insert = sServer.svrMXODBC_Insert(sConnect, sQry, sID, sError)
    End Function
    Public Function SelectLocalDataSetMulti(ByVal sConnect As String, ByVal saSelect() As String, ByVal saTableName() As String, ByVal iRowCount As Integer, ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXODBCServer.MXODBCServer
        SelectLocalDataSetMulti = sServer.svrMXODBC_SelectDataSetMulti(sConnect, saSelect, saTableName, iRowCount, ds, sError)
    End Function

    Public Function RENVATECGeneric_ListAll(ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            Return sServer.svrMX_ListAll(LiveLinkConfiguration.ConnectionString, sQry, sTableName, ds, sError, SharedSQLConection)
        Else
            Return sServer.svrMX_ListAll(LiveLinkConfiguration.ConnectionString, sQry, sTableName, ds, sError)
        End If
    End Function
    Public Function RENVATECGeneric_Execute(ByVal sQry As String, ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            Return sServer.svrMX_Execute(LiveLinkConfiguration.ConnectionString, sQry, sError, SharedSQLConection)
        Else
            Return sServer.svrMX_Execute(LiveLinkConfiguration.ConnectionString, sQry, sError)
        End If
    End Function
    'Added : Force using commserver connection
    Public Function RENVATECGeneric_Execute(ByVal connectionString As String, ByVal sQry As String, ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        ' Always opens its own connection; Share_DB_Connection is ignored here.
        Return sServer.svrMX_Execute(connectionString, sQry, sError)
    End Function

    ''' <summary>
    ''' Update, Insert and SelectDataSetMulti never use the shared connection, whatever
    ''' Share_DB_Connection says.
    ''' </summary>
    Public Function RENVATECGeneric_Update(ByVal sQry As String, ByVal sTableName As String, ByVal ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        RENVATECGeneric_Update = sServer.svrMX_Update(LiveLinkConfiguration.ConnectionString, sQry, sTableName, ds, sError)
    End Function

    Public Function RENVATECGeneric_Insert(ByVal sQry As String, ByRef sID As String, _
                                           ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        RENVATECGeneric_Insert = sServer.svrMX_Insert(LiveLinkConfiguration.ConnectionString, sQry, sID, sError)
    End Function
    Public Function SelectDataSetMulti(ByVal saSelect() As String, ByVal saTableName() As String, ByVal iRowCount As Integer, ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        SelectDataSetMulti = sServer.svrMX_SelectDataSetMulti(LiveLinkConfiguration.ConnectionString, saSelect, saTableName, iRowCount, ds, sError)
    End Function
    ' Added Force using commserver connection
    Public Function RENVATECGeneric_ListAll(ByVal connectionString As String, ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXServer.MXServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            ' Unlike the Execute overload that takes a connection string, this one still
            ' passes the shared connection when sharing is on, even though the caller supplied
            ' its own connection string.
            Return sServer.svrMX_ListAll(connectionString, sQry, sTableName, ds, sError, SharedSQLConection)
        Else
            Return sServer.svrMX_ListAll(connectionString, sQry, sTableName, ds, sError)
        End If

    End Function


    'UseODBC flag to check if the call is for ODBC or Commserver-SQL connection
    Public Function RENVATECGeneric_ListAll(ByVal UseODBC As Boolean, ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String, ByVal bNoMSA As Boolean) As Boolean
        'Changes for ODBC connection to get store list 
        If UseODBC Then
            Dim sServer As New MXODBCServer.MXODBCServer
            If bNoMSA = True Then
                ' The ODBC path never uses a shared connection; only the SQL Server path
                ' honours Share_DB_Connection.
                Return sServer.svrMXODBC_ListAll_NoMSA(LiveLinkConfiguration.ODBC_DB_Connect, sQry, sTableName, ds, sError)
            Else
                Return sServer.svrMXODBC_ListAll(LiveLinkConfiguration.ODBC_DB_Connect, sQry, sTableName, ds, sError)
            End If
        Else
            Dim sServer As New MXServer.MXServer
            If LiveLinkConfiguration.Share_DB_Connection = True Then
                Return sServer.svrMX_ListAll(LiveLinkConfiguration.ConnectionString, sQry, sTableName, ds, sError, SharedSQLConection)
            Else
                Return sServer.svrMX_ListAll(LiveLinkConfiguration.ConnectionString, sQry, sTableName, ds, sError)
            End If
        End If

    End Function
    'UseODBC flag to check if the call is for ODBC or Commserver-SQL connection
    Public Function RENVATECGeneric_Execute(ByVal UseODBC As Boolean, ByVal sQry As String, ByRef sError As String) As Boolean
        'Changes for ODBC connection to execute query
        If UseODBC Then
            Dim sServer As New MXODBCServer.MXODBCServer
            Return sServer.svrMXODBC_Execute(LiveLinkConfiguration.ODBC_DB_Connect, sQry, sError)
        Else
            Dim sServer As New MXServer.MXServer
            If LiveLinkConfiguration.Share_DB_Connection = True Then
                Return sServer.svrMX_Execute(LiveLinkConfiguration.ConnectionString, sQry, sError, SharedSQLConection)
            Else
                Return sServer.svrMX_Execute(LiveLinkConfiguration.ConnectionString, sQry, sError)
            End If
        End If

    End Function
#End Region

#Region "MSS OLEDB Methods"
    Public Function RENVATECGeneric_OleDB_ListAll(ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXOleDBServer.MXOleDBServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            Return sServer.svrMXOleDB_ListAll(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sTableName, ds, sError, SharedOleDBConection)
        Else
            Return sServer.svrMXOleDB_ListAll(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sTableName, ds, sError)
        End If
    End Function
    Public Function RENVATECGeneric_OleDB_ListAll(ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String, ByVal bNoMSA As Boolean) As Boolean
        Dim sServer As New MXOleDBServer.MXOleDBServer
        If bNoMSA = True Then
            ' The NoMSA path always opens its own connection, even when sharing is on.
            Return sServer.svrMXOleDB_ListAll_NoMSA(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sTableName, ds, sError)
        Else
            If LiveLinkConfiguration.Share_DB_Connection = True Then
                Return sServer.svrMXOleDB_ListAll(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sTableName, ds, sError, SharedOleDBConection)
            Else
                Return sServer.svrMXOleDB_ListAll(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sTableName, ds, sError)
            End If
        End If
    End Function
    Public Function RENVATECGeneric_OleDB_ListAll(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String) As Boolean
        Dim sServer As New MXOleDBServer.MXOleDBServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            Return sServer.svrMXOleDB_ListAll(sConnect, sQry, sTableName, ds, sError, SharedOleDBConection)
        Else
            Return sServer.svrMXOleDB_ListAll(sConnect, sQry, sTableName, ds, sError)
        End If
    End Function
    Public Function RENVATECGeneric_OleDB_ListAll(ByVal sConnect As String, ByVal sQry As String, ByVal sTableName As String, ByRef ds As DataSet, ByRef sError As String, ByVal bNoMSA As Boolean) As Boolean
        Dim sServer As New MXOleDBServer.MXOleDBServer
        If bNoMSA = True Then
            Return sServer.svrMXOleDB_ListAll_NoMSA(sConnect, sQry, sTableName, ds, sError)
        Else
            If LiveLinkConfiguration.Share_DB_Connection = True Then
                Return sServer.svrMXOleDB_ListAll(sConnect, sQry, sTableName, ds, sError, SharedOleDBConection)
            Else
                Return sServer.svrMXOleDB_ListAll(sConnect, sQry, sTableName, ds, sError)
            End If
        End If
    End Function
    Public Function RENVATECGeneric_OleDB_Execute(ByVal sQry As String, ByRef sError As String) As Boolean
        Dim sServer As New MXOleDBServer.MXOleDBServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            Return sServer.svrMXOleDB_Execute(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sError, SharedOleDBConection)
        Else
            Return sServer.svrMXOleDB_Execute(LiveLinkConfiguration.OleDB_DB_Connect, sQry, sError)
        End If
    End Function
    Public Function RENVATECGeneric_OleDB_Execute(ByVal sConnect As String, ByVal sQry As String, ByRef sError As String) As Boolean
        Dim sServer As New MXOleDBServer.MXOleDBServer
        If LiveLinkConfiguration.Share_DB_Connection = True Then
            Return sServer.svrMXOleDB_Execute(sConnect, sQry, sError, SharedOleDBConection)
        Else
            Return sServer.svrMXOleDB_Execute(sConnect, sQry, sError)
        End If
    End Function
#End Region

#Region "BASE VB Functions"

    ''' <summary>
    ''' CLng is tried first and Val only on failure. "12.6" gives 13 through CLng; "12abc" gives
    ''' 12 and an empty string gives 0 through Val.
    ''' </summary>
    Public Function ValCLng(ByVal sNumberText As String) As Integer
        Try
            Return CLng(sNumberText)
        Catch
            Return Val(sNumberText)
        End Try
    End Function

    ' 3/17/2016 Added - fix to EvalNull needed because DB value is an object.
    Public Function EvalNull(ByVal dbField As Object) As String
        If dbField Is DBNull.Value Then
            Return ""
        Else
            Return CType(dbField, String)
        End If
    End Function

    ''' <summary>
    ''' Same rule with a caller-chosen default; only DBNull gets the default, not Nothing.
    ''' </summary>
    Public Function EvalNull(ByVal dbField As Object, ByVal sDefault As String) As String
        If dbField Is DBNull.Value Then
            Return sDefault
        Else
            Return CType(dbField, String)
        End If
    End Function

#End Region
    'Need to get proxy at once and store as variable. This eliminates an issue in NTS where multple threaded calls cause proxy lookup stealing to fail
    'Proxy gets null when second threaded call is initiated while first call was still executing and reset has happened in HTTP_Response
    Public Function ConfigProxy() As Net.IWebProxy
        ' Any exception from the lookup returns Nothing, so callers must accept a missing
        ' proxy.
        Dim result As Net.IWebProxy = Nothing
        Try
            result = RENVATEC.Utilities.HttpDownload.Proxy(LiveLinkConfiguration.WebService_Proxy,
                                                LiveLinkConfiguration.WebService_Proxy_Auth,
                                                LiveLinkConfiguration.WebService_Proxy_User,
                                                LiveLinkConfiguration.WebService_Proxy_Password,
                                                LiveLinkConfiguration.WebService_Proxy_Domain,
                                                LiveLinkConfiguration.WebService_URL)
        Catch ex As Exception
            result = Nothing
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Gets the EntityId from the store setup table. If the EntityId cannot be read or is invalid -1 will be returned.
    ''' </summary>
    ''' <returns>The EntityId of the store location or -1.</returns>
    Public Function GetEntityId() As Integer

        ' When the StoreID key is absent the id is empty, which IsNumeric rejects, so the
        ' branches that read it return -1.
        Dim sStoreID As String = If(LiveLinkConfiguration.StoreID_KeyExists, LiveLinkConfiguration.StoreID.ToString, "")
        Dim bUseODBC As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim sODBCConnectString As String = LiveLinkConfiguration.ODBC_DB_Connect
        Dim sPOSType As String = LiveLinkConfiguration.POSType
        Dim sQueryString As String = String.Empty
        Dim sErrorString As String = String.Empty
        Dim dsTemp As DataSet = Nothing
        Dim iEntityId As Integer = -1

        Try
            ' A null POSType throws here and the Catch returns -1. Matching ignores case and
            ' surrounding spaces.
            Select Case sPOSType.ToUpper.Trim
                Case "PARJOURNAL", "PAN7700", "CRATOS", "ALOHA", "SIGNATURE", _
                     "PARINFUSION", "COMPRIS", "INTOUCH", "PAREXALT4", "OCTANE", _
                    "ICG", "MICROSOFTRMS", "NEWPOS", "IPOS", "UNIWELL"
                    sQueryString = "Select Top 1 IsNull(StoreId, -1) As EntityId From tbStoreInfo "

                Case "PIXELPOINT"
                    ' This POS database takes FIRST instead of TOP 1.
                    sQueryString = "Select First IsNull(StoreId, -1) As EntityId From tbStoreInfo"

                Case "MICROS"
                    ' Here the table lives in the custom schema.
                    sQueryString = "SELECT Top 1 IsNull(StoreId, -1) AS EntityId From custom.tbStoreInfo"

                Case "QUICKEN"
                    'Vietnam POS does not use the tbStoreInfo table to pick up the "Store ID". In that case, the store id will be available from the .xml configuration file.
                    'If its in the xml config file, then the exe reads the Store# from the xml in the xml config file. So its a trick to move the app further down without breaking it
                    'for the other POS writers
                    If IsNumeric(sStoreID) Then
                        ' IsNumeric also accepts values such as "12.5" or "1e3". The
                        ' conversion rounds "12.5" to 12 and turns "1e3" into 1000, and a
                        ' value past Integer range throws and ends as -1.
                        iEntityId = CType(sStoreID, Integer)
                    Else
                        iEntityId = -1
                    End If
                Case "PROTOUCH"
                    Dim sProTouchfile As String = LiveLinkConfiguration.ProTouchIniFile
                    ' An empty configured path falls back to the fixed default INI location.
                    If sProTouchfile = "" Then sProTouchfile = cProTouchIniFile
                    Dim ProTouchIniFile As New IniFile(sProTouchfile)
                    iEntityId = ProTouchIniFile.GetInteger("ObleTia", "EntityId", "-1")
                Case Else
                    If bUseODBC = "1" Then
                        If IsNumeric(sStoreID) Then
                            iEntityId = CType(sStoreID, Integer)
                        Else
                            iEntityId = -1
                        End If
                    Else ' SQL does use the tbStoreInfo table.
                        sQueryString = "Select Top 1 IsNull(StoreId, -1) As EntityId From tbStoreInfo"
                    End If
            End Select

            ' An empty query means the id was already decided from configuration or the INI
            ' file, so no database read happens.
            If sQueryString <> String.Empty Then
                If bUseODBC Then
                    ' NOTE: ExeCallProc uses the LiveLinkSvr.dll which doesn't allow NULL values for data columns.
                    '       As a result we use the ODBC to avoid this issue.
                    If RENVATECLocalGeneric_ListAll(sODBCConnectString, sQueryString, "tbStoreInfo", dsTemp, sErrorString) Then
                        ' Only exactly one row is accepted; an empty table leaves -1. The
                        ' DataSet finds "tbStoreinfo" through its case-insensitive fallback
                        ' lookup, and IsNull in the query maps a NULL StoreId to -1.
                        If dsTemp.Tables("tbStoreinfo").Rows.Count = 1 Then
                            iEntityId = CType(dsTemp.Tables("tbStoreInfo").Rows(0)("EntityId"), Integer)
                        End If
                    Else
                        ' A failed query is only logged; the caller still gets -1.
                        LogEvent("Unable to retrieve store number" & vbCrLf & "Error: " & sErrorString & _
                                 vbCrLf & "SQL: " & sQueryString)
                    End If
                Else
                    If RENVATECGeneric_ListAll(sQueryString, "tbStoreInfo", dsTemp, sErrorString) Then
                        If dsTemp.Tables("tbStoreinfo").Rows.Count = 1 Then
                            iEntityId = CType(dsTemp.Tables("tbStoreInfo").Rows(0)("EntityId"), Integer)
                        End If
                    Else
                        LogEvent("Unable to retrieve store number" & vbCrLf & "Error: " & sErrorString & _
                                 vbCrLf & "SQL: " & sQueryString)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as a null POSType, an exception from the INI reader or a
            ' StoreId that does not convert to Integer, gives -1.
            LogEvent(EventLogEntryType.Error, "Exception occurred retrieving EntityID from store setup. Exception: {0}", ex.ToString)
            iEntityId = -1
        End Try

        Return iEntityId
    End Function


    Enum ConnectionType As Integer
        All = 0
        NativeSQLOnly = 1
        OleDBOnly = 2
        ODBCOnly = 3

    End Enum
    ''' <summary>
    ''' Each connection is disposed in its own Try, so a failure on one does not keep the other
    ''' open. A field is cleared only after Dispose succeeds; if Dispose throws, the old object
    ''' stays in the field.
    ''' </summary>
    Public Function CloseSharedConnection(Optional ByVal dbConnectionType As ConnectionType = ConnectionType.All)
        Select Case dbConnectionType
            Case ConnectionType.All
                Try
                    If Not SharedSQLConection Is Nothing Then
                        SharedSQLConection.Dispose()
                        SharedSQLConection = Nothing
                    End If
                Catch ex As Exception
                    LogEvent("Close Shared Connection error (Native): " & ex.Message, EventLogEntryType.Warning)
                End Try

                Try
                    If Not SharedOleDBConection Is Nothing Then
                        SharedOleDBConection.Dispose()
                        SharedOleDBConection = Nothing
                    End If
                Catch ex As Exception
                    LogEvent("Close Shared Connection error (OleDB): " & ex.Message, EventLogEntryType.Warning)
                End Try
            Case ConnectionType.NativeSQLOnly
                Try
                    If Not SharedSQLConection Is Nothing Then
                        SharedSQLConection.Dispose()
                        SharedSQLConection = Nothing
                    End If
                Catch ex As Exception
                    LogEvent("Close Shared Connection error (Native): " & ex.Message, EventLogEntryType.Warning)
                End Try
            Case ConnectionType.OleDBOnly
                Try
                    If Not SharedOleDBConection Is Nothing Then
                        SharedOleDBConection.Dispose()
                        SharedOleDBConection = Nothing
                    End If
                Catch ex As Exception
                    LogEvent("Close Shared Connection error (OleDB): " & ex.Message, EventLogEntryType.Warning)
                End Try
            ' There is no shared ODBC connection field, so this case does nothing.
            Case ConnectionType.ODBCOnly
                'NOT yet supported.
        End Select


    End Function

#Region "UniqueMachineId"

    ''' <summary>
    ''' Read a key/value from the windows registry.
    ''' </summary>
    ''' <param name="Hive">Specifies the hive to perform the read on.</param>
    ''' <param name="SubKey">Specifies the sub key to be read. Will return DefaultValue if value is 'nothing'.</param>
    ''' <param name="Name">The name of the value to be read. Will return DefaultValue if value is 'nothing'.</param>
    ''' <param name="DefaultValue">Specifies the default value to return if the value is 'nothing' or when an error occurs. Optional.</param>
    ''' <returns>DefaultValue or the key value stored in the windows registry when successful.</returns>
    ''' <remarks></remarks>
    Public Function RegRead(ByVal Hive As RegistryKey, ByVal SubKey As String, ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Using key As RegistryKey = Hive.OpenSubKey(SubKey, False)
                If key Is Nothing Then Return DefaultValue
                Return key.GetValue(Name, DefaultValue)
            End Using
        Catch ex As Exception
            ' {2} is the line break, used twice for a blank line in the event log; LogToTrace
            ' flattens it to spaces.
            LogEvent(EventLogEntryType.Error, "Exception: Occurred reading registry key. KEY:[{0}] NAME:[{1}].{2}{2}Exception: {3}", SubKey, Name, vbCrLf, ex.ToString)
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Writes the key/value to the Windows Registry.
    ''' </summary>
    ''' <param name="Hive">The Windows Registry hive to be used.</param>
    ''' <param name="SubKey">The key sub path to be written at. Will create the sub key if the sub key doesn't currently exist.</param>
    ''' <param name="Name">The name of the value to be written.</param>
    ''' <param name="Value">The value to be written.</param>
    ''' <returns>'true' if successful, 'false' otherwise.</returns>
    ''' <remarks></remarks>
    Public Function RegWrite(ByVal Hive As RegistryKey, ByVal SubKey As String, ByVal Name As String, ByVal Value As String) As Boolean
        Try
            ' Writes a REG_SZ value because Value is a String. Any failure, such as no rights
            ' to write under HKLM, returns False with nothing logged.
            Dim key As RegistryKey = Hive.OpenSubKey(SubKey, True)
            If key Is Nothing Then key = Hive.CreateSubKey(SubKey)
            Using key
                key.SetValue(Name, Value)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a subkey from the registry.
    ''' </summary>
    ''' <param name="Hive">Specifies the hive to delete.</param>
    ''' <param name="SubKey">Specifies the subkey to delete.</param>
    ''' <returns>'true' if successful, 'false' otherwise.</returns>
    ''' <remarks></remarks>
    Public Function RegDelete(ByVal Hive As RegistryKey, ByVal SubKey As String) As Boolean
        Try
            ' DeleteSubKey throws when the subkey does not exist or still has child subkeys,
            ' so both cases return False.
            Hive.DeleteSubKey(SubKey)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a value from the registry.
    ''' </summary>
    ''' <param name="Hive">Specifies the hive to work with.</param>
    ''' <param name="SubKey">Specifies the subkey to work with.</param>
    ''' <param name="Value">Specifies the name of the value to delete.</param>
    ''' <returns>'true' if successful, 'false' otherwise.</returns>
    ''' <remarks></remarks>
    Public Function RegDeleteValue(ByVal Hive As RegistryKey, ByVal SubKey As String, ByVal Value As String) As Boolean
        Try
            Using key As RegistryKey = Hive.OpenSubKey(SubKey, True)
                ' A missing value is not an error here, but a missing subkey leaves key as
                ' Nothing and this call throws, which returns False.
                key.DeleteValue(Value, False)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Recreates the unique machine id. AbstractHostedServer uses this method when it detects its stuck in a loop that needs fixed.
    ''' </summary>
    ''' <param name="Identity"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RecreateUniqueMachineId(ByRef Identity As String) As String
        ' Deleting the subkey removes both MachineId and PendingMachineId, so the call below
        ' generates a fresh GUID and a new hash. DeleteSubKey fails when the subkey is missing
        ' or has child subkeys; then Identity is left unchanged and no new id is made.
        If RegDelete(Registry.LocalMachine, SubKey) Then
            Identity = GetUniqueMachineId()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns a unique machine ID. Will generate a new (or use the existing) 'machine id'
    ''' and pair it with the 'primary hard drive' and the 'cpu id' to uniquely identify the machine.
    ''' </summary>
    ''' <returns>Returns a unique machine ID.</returns>
    ''' <remarks>.</remarks>
    Public Function GetUniqueMachineId(Optional ByRef comExceptionThrown As Boolean = False) As String
        Dim systemInfo As New clsSysInfo("!CPU!_!DriveSerial!")
        Dim sGuid As String = String.Empty
        ' This is taken from clsSysInfo before the registry is touched, so it is set even when
        ' the function later returns an empty id.
        comExceptionThrown = systemInfo.COMExceptionThrown


        Dim s As String = String.Empty
        Try
            Dim tag As [String] = MachineId

            ' On first run no GUID is stored yet, so one is generated and written under HKLM.
            sGuid = RegRead(Registry.LocalMachine, SubKey, tag, String.Empty)
            If (sGuid = String.Empty) Then
                Try
                    sGuid = Guid.NewGuid().ToString()
                    ' Write failures are swallowed here; the read-back below decides whether
                    ' the new GUID is kept.
                    RegWrite(Registry.LocalMachine, SubKey, tag, sGuid)
                Catch ex As Exception
                End Try
                ' Reading the value back confirms it was stored. A GUID that never reached the
                ' registry would give a different machine id on the next call, so it is
                ' dropped and the id comes back empty instead.
                If (RegRead(Registry.LocalMachine, SubKey, tag, String.Empty) <> sGuid) Then sGuid = String.Empty
            End If

            ' All three parts must be non-empty. If any is missing the function returns an
            ' empty string rather than a partial id, and callers must treat that as failure.
            If (Not String.IsNullOrEmpty(sGuid) AndAlso Not String.IsNullOrEmpty(systemInfo.CPU) AndAlso Not String.IsNullOrEmpty(systemInfo.DriveSerial)) Then
                ' The hash input is "<guid>-<cpu>-<drive serial>" in that order. Changing the
                ' order, the separator or the hash changes the id of every machine already
                ' known.
                s = Brinofen.Services.BaseSystem.Polling.Polling.SHA1(sGuid & "-" & systemInfo.CPU & "-" & systemInfo.DriveSerial)
            Else
                RENVATEC.Utilities.MxLogger.LogInformationToTrace("Failed to get LiveLink ID. GUID:[{0}] CPU:[{1}] DRIVE:[{2}]", sGuid, systemInfo.CPU, systemInfo.DriveSerial)
            End If
        Catch ex As Exception
            RENVATEC.Utilities.MxLogger.LogInformationToTrace("Exception getting LiveLink ID: {0}", ex.ToString())
            s = String.Empty
        End Try

        Return s
    End Function

    ''' <summary>
    ''' Upgrades the unique machine ID. When a pending machine ID exists, it replaces the existing machine ID.
    ''' </summary>
    ''' <returns>The current machine ID.</returns>
    ''' <remarks></remarks>
    Public Function UpgradeMachineId() As String

        ' PendingMachineId is not removed here, so every call copies it over MachineId again
        ' until something else deletes it.
        Dim sNewMachineId As String = RegRead(Registry.LocalMachine, SubKey, PendingMachineId, "")

        If sNewMachineId <> String.Empty Then RegWrite(Registry.LocalMachine, SubKey, MachineId, sNewMachineId)

        ' Returns the stored GUID read back from the registry, not the hashed id from
        ' GetUniqueMachineId. If the write above failed, this is still the old value.
        Return RegRead(Registry.LocalMachine, SubKey, MachineId, "")

    End Function

    ''' <summary>
    ''' Sets LiveLink to auto start when the machine automatically starts.
    ''' If the value exists but doesn't match the acturl path the value is updated.
    ''' </summary>
    ''' <param name="autoStart">Indicates whether or not the value should exist.</param>
    ''' <remarks></remarks>
    Public Function SetRegistryLiveLinkAutoStarts(ByVal autoStart As Boolean)

        Dim hive As RegistryKey = Registry.LocalMachine
        Dim value As String = String.Empty

        If autoStart Then
            value = RegRead(hive, "Software\Microsoft\Windows\CurrentVersion\Run", "ObleTia LiveLink")
            ' Rewrites the entry whenever the stored path differs from this executable, so a
            ' moved install updates the Run value.
            If value = String.Empty OrElse value <> Application.ExecutablePath Then
                If RegWrite(hive, "Software\Microsoft\Windows\CurrentVersion\Run", "ObleTia LiveLink", Application.ExecutablePath) Then
                    LogEvent("LiveLink set to autostart in registry", EventLogEntryType.Information)

                    ' Delete all LiveLink shortcuts in the startup directories.
                    Dim startupFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
                    ' Startup-folder shortcuts are removed only after the Run value was
                    ' written, so autostart is never left with neither entry.
                    RemoveLiveLinkShortCuts(startupFolder)
                    RemoveLiveLinkShortCuts(startupFolder.ToLower.Replace("\" & Environment.UserName.ToLower & "\", "\All Users\"))
                Else
                    LogEvent("Unable to set LiveLink to autostart in registry", EventLogEntryType.Warning)
                End If
            End If
        Else
            ' Deletes only when a value is present, so disabling an absent entry logs nothing.
            If RegRead(hive, "Software\Microsoft\Windows\CurrentVersion\Run", "ObleTia LiveLink") <> String.Empty Then
                If RegDeleteValue(hive, "Software\Microsoft\Windows\CurrentVersion\Run", "ObleTia LiveLink") Then
                    LogEvent("LiveLink autostart disabled in registry", EventLogEntryType.Information)
                Else
                    LogEvent("Unable to disable LiveLink autostart in registry", EventLogEntryType.Warning)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Deletes any livelink shortcuts in the provided folder.
    ''' </summary>
    ''' <param name="path">The file path of the folder to clean.</param>
    ''' <remarks></remarks>
    Public Sub RemoveLiveLinkShortCuts(ByVal path As String)

        Try
            Dim di As New DirectoryInfo(path)
            ' Any .lnk whose name contains "livelink" is deleted, whatever it points to. The
            ' first error, such as a missing folder or a locked file, ends the loop and the
            ' remaining files stay.
            Dim files As FileInfo() = di.GetFiles("*livelink*.lnk")

            For Each fi As FileInfo In files
                If fi.Name.ToLower.Contains("livelink") Then
                    ' Delete the shortcut.
                    fi.Delete()
                End If
            Next
        Catch ex As Exception
            ' Do nothing.
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Full LogEvent which will write to both the eventlog and the MxLogger Traces.
    ''' </summary>
    ''' <param name="Description">Description of the Event to be logged</param>
    ''' <param name="LogType">Type of the Log</param>
    ''' <param name="EventId">Event ID</param>
    ''' <remarks></remarks>
    Public Function LogEvent(ByVal Description As String, Optional ByVal LogType As EventLogEntryType = EventLogEntryType.Error, Optional ByVal EventId As Integer = 0)
        Try
            ' Writes under the "MxLiveLink" source. If this fails, its error goes to the
            ' trace, and the description is still traced below.
            EventLog.WriteEntry("MxLiveLink", Description, LogType, EventId)
        Catch ex As Exception
            ' if an application or exe file heirarchy does not exist, ther EventLog.WriteEntry will return an error
            Try
                LogToTrace(EventLogEntryType.Error, ex.Message)
            Catch innerEx As Exception
                'Not much we can do here
            End Try
        End Try
        Try
            LogToTrace(LogType, Description)
        Catch ex As Exception
            ' Not much we can do here
        End Try
    End Function
    ''' <summary>
    ''' This version of LogEvent supports formatting
    ''' </summary>
    ''' <param name="LogType"></param>
    ''' <param name="Format"></param>
    ''' <param name="Args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LogEvent(ByVal LogType As EventLogEntryType, ByVal Format As String, ByVal ParamArray Args As Object())
        Try
            ' A malformed Format makes both String.Format calls throw. The FormatException
            ' message reaches the trace, but the message itself is lost.
            EventLog.WriteEntry("MxLiveLink", String.Format(Format, Args), LogType)
        Catch ex As Exception
            ' if an application or exe file heirarchy does not exist, ther EventLog.WriteEntry will return an error
            Try
                LogToTrace(EventLogEntryType.Error, ex.Message)
            Catch innerEx As Exception
                'Not much we can do here
            End Try
        End Try
        Try
            LogToTrace(LogType, String.Format(Format, Args))
        Catch ex As Exception
            ' Not much we can do here
        End Try
    End Function

#Region "EventLog Sanitize Messages and Trace Log"
    Private Sub LogToTrace(ByVal LogType As EventLogEntryType, ByVal description As String)
        ' Keeps each trace entry on one line. CRLF is replaced first so it becomes one space,
        ' not two: "a" & vbCrLf & "b" gives "a b". A null description throws here, and the
        ' callers catch it.
        description = description.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
        Select Case LogType
            Case EventLogEntryType.Error, EventLogEntryType.FailureAudit
                RENVATEC.Utilities.MxLogger.LogErrorToTrace(description)
            Case EventLogEntryType.Warning
                RENVATEC.Utilities.MxLogger.LogWarningToTrace(description)
            Case EventLogEntryType.Information, EventLogEntryType.SuccessAudit
                RENVATEC.Utilities.MxLogger.LogInformationToTrace(description)
        End Select
    End Sub
#End Region

    Public Function ClearFileAttribute(ByVal FileName As String, ByVal Attribute As System.IO.FileAttributes)
        Try
            ' Clears only the given bits: ReadOnly|Archive with ReadOnly passed leaves
            ' Archive. Returns False when the file is missing or the attributes cannot be set.
            System.IO.File.SetAttributes(FileName, CType(System.IO.File.GetAttributes(FileName) And Not Attribute, System.IO.FileAttributes))
            Return True
        Catch
            Return False
        End Try
    End Function

End Module
