' Deletes old synced sales data, runs periodic housekeeping (keep-alives, local-user refresh,
' timed restart and file-triggered shutdown), sends awake heartbeats to the server, and rebuilds
' the local user table from the web service. PurgeAllOldData either calls the business-day delete
' services or falls back to PurgeOldDataDefaultMethod, which builds one SQL batch whose date
' syntax depends on the POS type. ProcessAwake and ProcessLiveSync each call GetLease(True) and
' then need a non-empty session key before they talk to the server. SyncLocalUsers fetches users
' and hands the DataSet to ReplaceLocalUsers, which replaces tbLocalUsers in a single transaction
' batch. Shared counters and timestamps such as _awakeCounter, lastKeepAlive, _liveSyncLastPoll
' and _syncLocalUserIntervalCount carry throttling state between timer calls.
Imports System.Timers
Imports System.Data.SqlClient
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.Common
Imports Brinofen.LiveLink.Data
Imports Brinofen.Services
Imports Brinofen.Services.BaseSystem.Polling
Imports System.Data.Odbc
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Brinofen.LiveLink.Interface
Imports RENVATEC.Utilities

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

    ''' <summary>
    ''' Returns the column list used for INSERTs into tbSalesMain: an explicit list for Aloha and
    ''' "*" for every other POS type. The type is trimmed and upper-cased, so " aloha " also
    ''' matches; a Nothing argument throws at Trim.
    ''' </summary>
    Public Shared Function GettbSalesMainFieldsForInsert(ByVal myPOSType As String) As String
        ' NULL Field Values for Default when nothing is in the Pos Summary
        '  3/3/2011 - Must Specific List the Fields to INSERT AS MANY IMPORTS use "*" for Fields but Now we go by POS_TYPE!!!
        '   Need to find a better way of doing this (perhaps Interface and POS Classes can contain the Field list for INSERT as well as the VALUES list).
        Dim fieldList As String = "*"

        Select Case myPOSType.Trim.ToUpper
            Case "ALOHA"
                fieldList = "" 'We Take out the Primary Key from the LL_DB for Multi-Tenant Aloha
                fieldList &= "RecordType, "
                fieldList &= "TransactionID, "
                fieldList &= "RecordSubType, "
                fieldList &= "SubTypeDescription, "
                fieldList &= "EntityID, "
                fieldList &= "RegisterID, "
                fieldList &= "PollDate, "
                fieldList &= "PollCount, "
                fieldList &= "PollAmount, "
                fieldList &= "ClerkID, "
                fieldList &= "ClerkName, "
                fieldList &= "CustomerID, "
                fieldList &= "Synced, "
                fieldList &= "PLUCodeID, "
                fieldList &= "PLUCode, "
                fieldList &= "SequenceNo, "
                fieldList &= "Flag, "
                fieldList &= "ApplyTax, "
                fieldList &= "PriceLevel, "
                fieldList &= "POSTransactionID, "
                fieldList &= "DateAdded, "
                ' Both branches add ParentID, so the only difference is BusinessDay. VER2 yields
                ' "...DateAdded, ParentID, BusinessDay, ItemTax..." and other versions yield
                ' "...DateAdded, ParentID, ItemTax...".
                If LiveLinkConfiguration.AlohaVersion = "VER2" Then
                    fieldList &= "ParentID, "
                    fieldList &= "BusinessDay, "
                Else
                    fieldList &= "ParentID, "
                End If
                fieldList &= "ItemTax, "
                fieldList &= "ItemDiscount, "
                fieldList &= "TransactionVersion, "
                ' The last column has no trailing comma, which keeps the list valid when it is
                ' placed inside INSERT INTO tbSalesMain (...).
                fieldList &= "AdditionalInfo"
            Case Else
                fieldList = "*"
        End Select
        Return fieldList
    End Function

    Public Sub PurgeAllOldData(ByVal UseODBC As Boolean, ByVal daysBeforeObsolete As Integer, ByVal posType As String, Optional ByVal alwaysUseDefaultMethod As Boolean = False)
        ' A value of zero turns purging off completely; not even _posCommon.PurgeOldData runs.
        If daysBeforeObsolete <> 0 Then
            _posCommon.PurgeOldData(daysBeforeObsolete)
            If alwaysUseDefaultMethod Then
                PurgeOldDataDefaultMethod(daysBeforeObsolete, posType, UseODBC)
            Else
                LogStatus.Invoke("Waiting...", "Clearing obsolete data - over " & Trim(Str(daysBeforeObsolete)) & " days. ")
                Dim dataPurgeMethod As DataPurgeMethodType = DataPurgeMethodType.Default
                ' For MICROS the configured purge method is never read, so the default SQL method
                ' is used whatever DataPurgeMethod says. If reading the setting throws, the
                ' Default value set just above is kept.
                If LiveLinkConfiguration.POSType.ToUpper <> "MICROS" Then ' hack job now for them for new db size
                    Try
                        dataPurgeMethod = LiveLinkConfiguration.DataPurgeMethod
                    Catch ex As Exception
                        LogStatus.Invoke("Error...", $"Unknown data purge method [{ex.Message}]. Using default method.")
                    End Try
                End If
                ' The cutoff is today's midnight minus the day count. Run at 14:00 with 7 days,
                ' rows are compared against 00:00 seven days earlier. Both services also receive
                ' MaximumDeleteRowCount.
                If dataPurgeMethod = DataPurgeMethodType.BusinessDay Then
                    Dim businessDate As Date = Date.Now
                    businessDate = businessDate.Date
                    Brinofen.Services.LiveLink.SalesMainService.DeleteSyncedByBusinessDay(businessDate.AddDays(-1 * daysBeforeObsolete), LiveLinkConfiguration.MaximumDeleteRowCount)
                    businessDate = Date.Now
                    businessDate = businessDate.Date
                    Brinofen.Services.LiveLink.ExtendedPOSDataService.DeleteSyncedByBusinessDay(businessDate.AddDays(-1 * daysBeforeObsolete), LiveLinkConfiguration.MaximumDeleteRowCount)
                Else
                    PurgeOldDataDefaultMethod(daysBeforeObsolete, posType, UseODBC)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a single DELETE on tbSalesMain for synced rows (Synced &lt;&gt; 0) older than the
    ''' cutoff. The date literal and column vary by POS type. Extended POS data is purged afterwards
    ''' only if that statement succeeds.
    ''' </summary>
    Private Sub PurgeOldDataDefaultMethod(ByVal daysBeforeObsolete As Integer, ByVal posType As String, ByVal UseODBC As Boolean)
        Dim strError As String = String.Empty
        Dim whereSQL As String
        Dim deleteSetDateFormatSQL As String = String.Empty
        Dim setRowCountSQL As String = String.Empty

        ' this is the query for setting the date format to US_ENGLISH, other wise the date comparison will


        Select Case UCase(Trim(posType))
            Case "PROTOUCH"
                ' PROTOUCH uses an ODBC {ts '...'} escape with the full time of day. The cutoff is
                ' therefore exactly N days before now, not midnight.
                whereSQL = "(PollDate < {ts '" & Trim(Format(DateAdd(DateInterval.Day, daysBeforeObsolete * -1, Now), "yyyy-MM-dd HH:mm:ss")) & "'}) "
            Case "MICROS"
                ' MICROS and PIXELPOINT cut off at midnight in yyyyMMdd form and append "commit
                ' work" so the batch commits itself. PIXELPOINT compares DateAdded instead of
                ' PollDate.
                whereSQL = "(convert(DateTime,PollDate) < '" & Trim(Format(DateAdd(DateInterval.Day, daysBeforeObsolete * -1, Now).Date, "yyyyMMdd")) & "'); commit work; "
            Case "PIXELPOINT"
                whereSQL = "(DateAdded < '" & Trim(Format(DateAdd(DateInterval.Day, daysBeforeObsolete * -1, Now).Date, "yyyyMMdd")) & "'); commit work; "
            Case "QUICKEN"
                ' QUICKEN compares the Date_Time column against a #dd-MMM-yyyy# literal at
                ' midnight.
                whereSQL = "(Date_Time < #" & Trim(Format(DateAdd(DateInterval.Day, daysBeforeObsolete * -1, Now).Date, "dd-MMM-yyyy")) & "#) "
            Case Else
                ' The default path caps the delete with SET ROWCOUNT and fixes the session
                ' language so that convert reads the 'yyyyMMdd HH:mm' string consistently. The
                ' WHERE text ends with SET ROWCOUNT 0, so the cap is reset after the delete runs.
                setRowCountSQL = String.Format("SET ROWCOUNT {0}{1} ", LiveLinkConfiguration.MaximumDeleteRowCount, vbCrLf)
                deleteSetDateFormatSQL = "SET LANGUAGE us_english "
                whereSQL = String.Format("(convert(DateTime,PollDate) < '{0}') {1}SET ROWCOUNT 0 ", Trim(Format(DateAdd(DateInterval.Day, daysBeforeObsolete * -1, Now), "yyyyMMdd HH:mm")), vbCrLf)
        End Select
        ' Order matters: the prefixes must precede the DELETE, and any trailing statements ride at
        ' the end of whereSQL. Default example: "SET ROWCOUNT 500", "SET LANGUAGE us_english
        ' Delete From tbSalesMain Where (Synced <> 0) and (convert(...) < '...')", then "SET
        ' ROWCOUNT 0".
        whereSQL = String.Format("{0}{1}Delete From tbSalesMain Where (Synced <> 0) and {2}", setRowCountSQL, deleteSetDateFormatSQL, whereSQL)
        If RENVATECGeneric_Execute(UseODBC, whereSQL, strError) Then
            LogStatus.Invoke("Waiting...", "Obsolete data cleared.")
        Else
            LogStatus.Invoke("Error...", "Error clearing obsolete data (Clear) - " & strError)
            Exit Sub
        End If
        ' MICROS and PIXELPOINT skip the extended POS data purge. Every other type deletes it from
        ' the midnight-based cutoff, as the business-day path does.
        If UCase(Trim(posType)) <> "MICROS" AndAlso UCase(Trim(posType)) <> "PIXELPOINT" Then
            ' delete extended pos data
            Dim businessDate As Date = Date.Now
            businessDate = businessDate.Date
            Brinofen.Services.LiveLink.ExtendedPOSDataService.DeleteSyncedByBusinessDay(businessDate.AddDays(-1 * daysBeforeObsolete), LiveLinkConfiguration.MaximumDeleteRowCount)
        End If


    End Sub
    ''' <summary>
    ''' Deletes MPNC_TXN rows whose CREATED_ON falls before midnight N days ago, using the MRD
    ''' connection string, with the same row cap and language prefix as the default purge. There is
    ''' no zero check here: 0 days cuts off at today's midnight. Failures go to the event log, not
    ''' the status callback.
    ''' </summary>
    Public Sub PurgeOldMRDData(daysBeforeObsolete As Integer)
        Dim strError As String = String.Empty
        Dim whereSQL As String
        Dim deleteSetDateFormatSQL As String
        Dim setRowCountSQL As String

        setRowCountSQL = String.Format("SET ROWCOUNT {0}{1} ", LiveLinkConfiguration.MaximumDeleteRowCount, vbCrLf)
        deleteSetDateFormatSQL = "SET LANGUAGE us_english "
        whereSQL = String.Format("(convert(DateTime,CREATED_ON) < '{0}') ", Trim(Format(DateAdd(DateInterval.Day, daysBeforeObsolete * -1, Now), "yyyyMMdd")))
        whereSQL = String.Format("{0}{1}Delete From MPNC_TXN Where {2}{3}SET ROWCOUNT 0 ", setRowCountSQL, deleteSetDateFormatSQL, whereSQL, vbCrLf)
        If Not RENVATECGeneric_Execute(LiveLinkConfiguration.MRDConnectionString, whereSQL, strError) Then
            LogEvent(EventLogEntryType.Error, "Error clearing obsolete MRD (MPNC_TXN) data - " & strError)
        End If

    End Sub
    ''' <summary>
    ''' Sets the ping timer and _isRunning together with the poll timer. Stopping also resets
    ''' CurrentCount to zero, so the count starts fresh on the next start.
    ''' </summary>
    Private Sub StartStopMainTimer(ByVal start As Boolean)
        _isRunning = start
        StartStopPingTimer(start)
        If start Then
            _timerPoll.Start()
        Else
            _timerPoll.Stop()
            CurrentCount = 0
        End If
    End Sub
    Private Sub AutoKeepAlive()
        ' Throttles to one pass per KeepAliveInterval minutes. lastKeepAlive is updated before
        ' sending, so a failed pass is not retried until the next interval.
        If lastKeepAlive.AddMinutes(LiveLinkConfiguration.KeepAliveInterval) < Date.Now Then
            lastKeepAlive = Date.Now
            'send keepalives for enabled imports
            Try
                ' Only enabled imports are sent keep-alives, and only when EntityID is positive.
                ' Any exception is swallowed and also ends the loop, so the remaining imports are
                ' skipped for that pass.
                For Each importConfiguration In _importConfigurationList.Values
                    If importConfiguration.Enabled Then
                        If EntityID > 0 Then importConfiguration.KeepAlive(EntityID)
                    End If
                Next
            Catch

            End Try
        End If
    End Sub
    Private Sub AutoStartPOSSpecific()
        StartRadiantListener()
        StartAlohaListener()
    End Sub
    Private Sub AutoStopPOSSpecific()
        StopRadiantListener()
        StopAlohaListener()
    End Sub
    ''' <summary>
    ''' Counts calls and syncs once the count divided by 60 reaches SyncLocalUserInterval. With an
    ''' interval of 5, 299/60 is about 4.98, so the sync runs on the 300th call. The counter resets
    ''' whether or not the sync succeeds.
    ''' </summary>
    Private Sub CheckSyncLocalUsers()
        If UseSyncLocalUsers() Then
            _syncLocalUserIntervalCount += 1
            If (_syncLocalUserIntervalCount / 60) >= LiveLinkConfiguration.SyncLocalUserInterval Then
                SyncLocalUsers()
                _syncLocalUserIntervalCount = 0
            End If
        End If
    End Sub
    Private Function UseSyncLocalUsers() As Boolean
        Return LiveLinkConfiguration.TimeClockAvailable OrElse LiveLinkConfiguration.ZKFingerprintEnabled
    End Function
    ''' <summary>
    ''' A restart takes priority; the shutdown file is checked only when no restart fired on this
    ''' call.
    ''' </summary>
    Private Sub CheckAction()
        If BounceLiveLink() Then
            LogEvent(EventLogEntryType.Information, "LiveLink re-start triggered. Application was started at [{0}]. LiveLink is set to re-start every {1} days", LiveLinkStartTime.ToString("dd-MMM-yyyy HH:mm:ss"), LiveLinkRestartFrequency)
        Else
            If ForceShutDown() Then
                LogEvent(EventLogEntryType.Information, "User forced a shutdown with file [{0}]", LiveLinkShutDownFile)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restarts only when a frequency is set (0 disables it), the uptime has passed that many days,
    ''' and the local hour is 3 or 4. With a frequency of 3 and a start at 10:00, the first
    ''' qualifying call falls at 03:00 four days later. The local Now shadows Date.Now.
    ''' </summary>
    Private Function BounceLiveLink() As Boolean
        Dim bBounce As Boolean = False
        Dim Now As Date = Date.Now
        'Only want to restart after 3am and before 5am. any later - may hinder overnight downloads
        If LiveLinkRestartFrequency > 0 AndAlso Now > LiveLinkStartTime.AddDays(LiveLinkRestartFrequency) AndAlso Now.Hour >= 3 AndAlso Now.Hour < 5 Then
            RestartLiveLink()

            bBounce = True
        End If
        Return bBounce
    End Function

    Private Function ForceShutDown() As Boolean
        Dim bShutDown As Boolean = False

        ' The file is deleted before the event is raised, so each shutdown file triggers only one
        ' shutdown.
        If File.Exists(LiveLinkShutDownFile) Then
            File.Delete(LiveLinkShutDownFile)
            bShutDown = True
            RaiseEvent ShutdownEvent(Me, New EventArgs)
        End If

        Return bShutDown
    End Function
    Private Sub RestartLiveLink()
        LogEvent(EventLogEntryType.Information, "LiveLink is restarting ...")
        RaiseEvent RestartEvent(Me, New EventArgs)
    End Sub
    Private Sub UserAccess(ByVal accessEnabled As Boolean)

        RaiseEvent AccessEvent(Me, New AccessEventArgs(accessEnabled))
    End Sub
    ''' <summary>
    ''' Sends the heartbeat when forced, when a conditional lease exists, or when Is_OK_To_Send
    ''' allows it. It returns True only when the log DataSet was sent. Startup info is sent once,
    ''' tracked by _startupSent, and nothing is sent without a conditional session key.
    ''' </summary>
    Friend Function ProcessAwake(Optional Force As Boolean = False) As Boolean
        'To save bandwidth we only send the awake message if we have an existing conditional lease
        Dim bData As Boolean = False
        UserAccess(False)
        If Force OrElse HasConditionalLease() OrElse Is_OK_To_Send() Then
            GetLease(True)
            If Not _startupSent Then
                SendStartupInfo()
            End If
            If _conditionalSessionKey <> String.Empty Then
                Try
                    Dim dsData As New DataSet, eventName As String = String.Empty
                    CreateLogTable(dsData)
                    'only send full server info at startup and once a day thereafter
                    If Force Or _awakeCounter = 0 Then
                        If Force Then
                            eventName = "** Awake Info - Forced (UTC) **"
                        Else
                            eventName = "** Awake Info (UTC) **"
                        End If

                        AddLogInfo(dsData, SessionMessage.msg_Information, eventName, Format(DateTime.Now.ToUniversalTime, "dd-MMM-yyyy HH:mm:ss"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "TotalRecords", GetAwakeData("TotalRecords"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "UnSyncedRecords", GetAwakeData("UnSyncedRecords"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "ErrorRecords", GetAwakeData("ErrorRecords"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "WrongEntityRecords", GetAwakeData("WrongEntity"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "DateLastRecord", GetAwakeData("DateLastRecord"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "DateLastSyncedRecord", GetAwakeData("DateLastSyncedRecord"))
                        ' A failure to read disk information is logged as an error row, so the
                        ' rest of the heartbeat is still sent.
                        Try
                            Dim sysInfo As New clsSysInfo
                            If sysInfo.FixedDisk1 <> "" Then
                                AddLogInfo(dsData, SessionMessage.msg_Information, "Fixed Disk 1", sysInfo.FixedDisk1)
                            End If
                            If sysInfo.FixedDisk2 <> "" Then
                                AddLogInfo(dsData, SessionMessage.msg_Information, "Fixed Disk 2", sysInfo.FixedDisk2)
                            End If
                            If sysInfo.FixedDisk3 <> "" Then
                                AddLogInfo(dsData, SessionMessage.msg_Information, "Fixed Disk 3", sysInfo.FixedDisk3)
                            End If
                            sysInfo = Nothing
                        Catch ex As Exception
                            AddLogInfo(dsData, SessionMessage.msg_Error, "System Info", "Unable to retrieve disk space info")
                        End Try
                    End If
                    'add a conditional message for entity and register info
                    If Force OrElse HasConditionalLease() Then
                        ' A heartbeat title is added only when no full-info header was written
                        ' above, so each message carries a single header row.
                        If (Not Force) And (eventName = String.Empty) Then AddLogInfo(dsData, SessionMessage.msg_Information, "** Awake Heartbeat - Conditional (UTC) **", Format(DateTime.Now.ToUniversalTime, "dd-MMM-yyyy HH:mm:ss"))
                        AddLogInfo(dsData, SessionMessage.msg_Information, "Store Info", "EntityId: " & GetEntityId() & ", RegisterId: " & GetRegisterId())
                    Else
                        ' The non-conditional path adds a plain heartbeat row unless a header
                        ' exists. The InTouch latest-export time is added only when it has
                        ' changed, and the flag is then cleared so the same value is not sent
                        ' again.
                        If eventName = String.Empty Then
                            AddLogInfo(dsData, SessionMessage.msg_Information, "** Awake Heartbeat(UTC) **", Format(DateTime.Now.ToUniversalTime, "dd-MMM-yyyy HH:mm:ss"))
                            'only send lastExport with non-conditional awake
                            If _importConfigurationList.ContainsKey(LiveLinkImportType.Intouch) Then
                                Dim config As POS.InTouch.InTouchConfiguration = DirectCast(_importConfigurationList(LiveLinkImportType.Intouch), POS.InTouch.InTouchConfiguration)
                                If config.LatestExportChanged Then
                                    AddLogInfo(dsData, SessionMessage.msg_Information, "InTouch;Latest Export", Format(config.LatestExport, "dd-MMM-yyyy HH:mm:ss"))
                                    config.LatestExportChanged = False
                                End If
                            End If
                        End If
                    End If
                    ' An unsent log returns False before _awakeCounter advances, so a pending
                    ' full-info heartbeat is tried again next time.
                    If Not SendLogInfo(dsData) Then Return False

                    _awakeCounter = (_awakeCounter + 1) Mod _awakeCounterVerbose
                    LogStatus("", "Heartbeat sent")
                    bData = True
                Catch e As WebException
                    LogStatus("Error", e.Message)
                    BackOffCommunications(False, -1)
                Catch ex As Exception
                    LogStatus("Error", "Unable to send Awake Info")
                End Try
            End If
        End If
        Return bData
    End Function

    Private Sub ProcessLiveSync(Optional force As Boolean = False)
        If LiveLinkConfiguration.LiveSyncEnabled Then
            ' Runs when LiveSyncInterval minutes have passed or when forced. _liveSyncLastPoll is
            ' updated even when there is no session key or the send fails, so the next attempt
            ' waits a full interval.
            If _liveSyncLastPoll.AddMinutes(LiveLinkConfiguration.LiveSyncInterval) < Date.Now OrElse force Then
                GetLease(True)
                If _sessionKey <> String.Empty Then
                    If Not LiveSyncDataSend.SendLiveSync(_liveLinkID, _sessionKey, EntityID, LogStatus) Then
                        LogStatus("Error", "Error occurring syncing live data with server. See event logs for details")
                    End If
                End If
                _liveSyncLastPoll = Date.Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a web service client from the configured URL and proxy, obtains a lease, and fetches
    ''' the user list. The result is True only when the response code is Success and
    ''' ReplaceLocalUsers succeeds; in every other case it stays False.
    ''' </summary>
    Public Function SyncLocalUsers() As Boolean Implements ILiveLinkCore.SyncLocalUsers
        Dim isSuccess As Boolean
        Dim WebService As New LiveLinkWebService
        WebService.Url = LiveLinkConfiguration.WebService_URL
        LoadProxy(WebService)
        GetLease(True)
        If _sessionKey <> String.Empty Then
            Try
                LogStatus("", "Retrieving user list")
                Dim result As POS.Common.eRetailer.LiveLinkResponse = WebService.GetUsers(_liveLinkID, _sessionKey, EntityID)
                If result.ResponseCode = POS.Common.eRetailer.LiveLinkResponseCode.Success Then
                    isSuccess = ReplaceLocalUsers(result.ResponseData)
                Else

                    LogStatus("", "Failed to retrieve user list")
                End If
            Catch ex As Exception
                LogStatus("Error", ex.Message)
            End Try
        End If
        Return isSuccess
    End Function

    ''' <summary>
    ''' Builds one batch: BEGIN TRANSACTION, delete all local users, one INSERT per valid row,
    ''' COMMIT TRANSACTION. The local EntityID shadows the class member of the same name while this
    ''' method runs.
    ''' </summary>
    Public Function ReplaceLocalUsers(ByVal UsersData As DataSet) As Boolean
        Dim POS_Type As String, UseODBC As Boolean
        Dim sSQL As String, sSQLDet As String = String.Empty, strError As String = String.Empty
        Dim UserId As Int64
        Dim UserName As String
        Dim UserPassword As String
        Dim FirstName As String
        Dim LastName As String
        Dim POSIDName As String
        Dim EmployeeID As Int64
        Dim EntityID As Int64
        Dim EmployeeNumber As String
        Dim Fingerprint As String
        Dim IsManager As Boolean

        POS_Type = LiveLinkConfiguration.POSType
        UseODBC = LiveLinkConfiguration.Use_ODBC_DB_Connect


        sSQL = "BEGIN TRANSACTION"
        ' POS_Type is matched exactly as configured, with no trimming or case change. MICROS and
        ' PIXELPOINT get DELETE without FROM.
        Select Case POS_Type
            Case "MICROS"
                sSQL = sSQL & vbCrLf & "DELETE tbLocalUsers" & vbCrLf
            Case "PIXELPOINT"
                sSQL = sSQL & vbCrLf & "DELETE tbLocalUsers" & vbCrLf
            Case Else
                sSQL = sSQL & vbCrLf & "DELETE FROM tbLocalUsers" & vbCrLf
        End Select
        If UsersData.Tables(0).Rows.Count > 0 Then
            For Each UserRow As DataRow In UsersData.Tables(0).Rows
                UserId = CLng(EvalNull(UserRow.Item("UserId"), "0"))
                UserName = EvalNull(UserRow.Item("UserName"), "")
                UserPassword = EvalNull(UserRow.Item("UserPassword"), "")
                FirstName = EvalNull(UserRow.Item("FirstName"), "")
                LastName = EvalNull(UserRow.Item("LastName"), "")
                POSIDName = EvalNull(UserRow.Item("POSIDName"), "")
                EmployeeID = CLng(EvalNull(UserRow.Item("employeeID"), "0"))
                EntityID = CLng(EvalNull(UserRow.Item("EntityID"), "0"))
                EmployeeNumber = MxDataUtility.TryGetValueFromRow(Of String)(UserRow, "EmployeeNumber", String.Empty)
                Fingerprint = MxDataUtility.TryGetValueFromRow(Of String)(UserRow, "Fingerprint", String.Empty)
                IsManager = MxDataUtility.TryGetValueFromRow(Of Boolean)(UserRow, "IsManager", False)
                ' Rows with a non-positive UserId or an empty UserName are skipped, not inserted.
                If UserId > 0 AndAlso UserName <> String.Empty Then
                    sSQLDet &= "INSERT INTO tbLocalUsers (UserId, UserName, UserPassword, FirstName, LastName, POSIDName, EmployeeID, EntityID, EmployeeNumber, Fingerprint, IsManager) VALUES ("
                    sSQLDet &= UserId.ToString & ", "
                    sSQLDet &= "'" & EncodeSQL(UserName) & "', "
                    sSQLDet &= "'" & EncodeSQL(UserPassword) & "', "
                    sSQLDet &= "'" & EncodeSQL(FirstName) & "', "
                    sSQLDet &= "'" & EncodeSQL(LastName) & "', "
                    sSQLDet &= "'" & EncodeSQL(POSIDName) & "', "
                    sSQLDet &= EmployeeID.ToString & ", "
                    sSQLDet &= EntityID.ToString & ", "
                    sSQLDet &= "'" & EncodeSQL(EmployeeNumber) & "', "
                    sSQLDet &= "'" & EncodeSQL(Fingerprint) & "', "
                    ' IsManager is written as a number: True becomes 1 and False becomes 0.
                    sSQLDet &= Convert.ToInt16(IsManager) & ") " & vbCrLf
                End If
            Next
            ' The batch runs only when at least one INSERT was built. An empty or all-invalid list
            ' leaves the existing tbLocalUsers rows untouched and falls through to "No users
            ' retrieved" with False.
            If sSQLDet <> String.Empty Then
                sSQL &= sSQLDet
                sSQL &= "COMMIT TRANSACTION"
                If Not RENVATECGeneric_Execute(UseODBC, sSQL, strError) Then
                    LogEvent(EventLogEntryType.Error, "Failed to update local users.{0}Error=[{1}]", vbCrLf, strError)
                    SetStatus("Failed to update users")
                    Return False
                Else
                    'Check for importsuccess
                    SetStatus("Updated local users")
                    Return True
                End If
            End If
        End If
        SetStatus("No users retrieved")
        Return False
    End Function
End Class
