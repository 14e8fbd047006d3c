' Packages diagnostic messages into a compressed DataSet and posts them to the LiveLink web
' service, and passes commands received from the server to the configured POS or device handlers.
' CreateLogTable must run before AddLogInfo, because rows go into the table named LogDataFormat
' that it adds. Both SendLogInfo overloads renew the lease first, send only when a lease or send
' permission exists and a conditional session key is set, and retry once after a license-expired
' reply. SendStartupInfo collects process and machine details into one DataSet and sets
' _startupSent once the send succeeds. SavePOSCommandData, SendPOSCommand and
' WriteNewConfigSettings route incoming data to DORLEZA, the POS command store, Compris, iPOS, the
' ZK fingerprint device or the application settings, using the handlers held in
' _importConfigurationList.
Imports Microsoft.Win32
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.Configuration
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.eRetailer
Imports Brinofen.POS.Compris
Imports Brinofen.POS.iPOS
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.Services.BaseSystem.Polling
Imports Brinofen.Services.LiveLink
Imports RENVATEC.Utilities
Partial Public Class LiveLinkCore
    Implements Brinofen.LiveLink.Interface.ILiveLinkCore

    ''' <summary>
    ''' Adds one row to the LogDataFormat table of the given DataSet. Any exception is swallowed, so
    ''' the message is silently dropped if the table was never created. Callers ignore the returned
    ''' Object.
    ''' </summary>
    Private Function AddLogInfo(ByRef LogDataSet As DataSet, ByVal MessageType As SessionMessage, ByVal MessageName As String, ByVal MessageDescription As String) As Object
        Try
            Dim LogDataRow As DataRow
            LogDataRow = LogDataSet.Tables(LogDataFormat).NewRow()
            LogDataRow.Item("MessageType") = MessageType
            LogDataRow.Item("MessageName") = MessageName
            LogDataRow.Item("MessageDescription") = MessageDescription
            LogDataSet.Tables(LogDataFormat).Rows.Add(LogDataRow)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Adds the LogDataFormat table with three string columns: MessageType, MessageName and
    ''' MessageDescription. A second call on the same DataSet fails on the duplicate table name
    ''' inside the Try, so the existing table is left as it is.
    ''' </summary>
    Private Sub CreateLogTable(ByRef LogDataSet As DataSet)
        Try
            LogDataSet.Tables.Add(New DataTable(LogDataFormat))
            LogDataSet.Tables(LogDataFormat).Columns.Add(New DataColumn("MessageType", System.Type.GetType("System.String")))
            LogDataSet.Tables(LogDataFormat).Columns.Add(New DataColumn("MessageName", System.Type.GetType("System.String")))
            LogDataSet.Tables(LogDataFormat).Columns.Add(New DataColumn("MessageDescription", System.Type.GetType("System.String")))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Public entry point for error messages. It sends a single msg_Error row through the
    ''' one-message overload of SendLogInfo and returns whether the server accepted it.
    ''' </summary>
    Public Function SendErrorLogInfo(ByVal messageName As String, ByVal MessageDescription As String) As Boolean Implements ILiveLinkCore.SendErrorLogInfo
        Return SendLogInfo(SessionMessage.msg_Error, messageName, MessageDescription)
    End Function

    ''' <summary>
    ''' Wraps one message in a fresh one-row DataSet and hands it to the DataSet overload. It
    ''' returns False when neither the lease check nor Is_OK_To_Send allows sending, or when no
    ''' conditional session key exists. Exceptions are swallowed here, unlike in the DataSet
    ''' overload.
    ''' </summary>
    Private Function SendLogInfo(ByVal MessageType As SessionMessage, ByVal MessageName As String, ByVal MessageDescription As String) As Boolean
        GetLease(True)
        Dim ReturnValue As Boolean = False
        If HasConditionalLease() OrElse Is_OK_To_Send() Then
            Try
                ' An empty conditional session key means nothing is built or sent, and the result
                ' stays False.
                If _conditionalSessionKey <> "" Then
                    Dim LogDS As DataSet
                    LogDS = New DataSet
                    CreateLogTable(LogDS)
                    AddLogInfo(LogDS, MessageType, MessageName, MessageDescription)
                    ReturnValue = SendLogInfo(LogDS)
                End If
            Catch ex As Exception
                'Don't do anything, this is so as to not break the flow of our application because if a log cannot be sent 
                'to the server it shouldn't affect the functionality of LiveLink
            End Try
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Sends a whole log DataSet, compressed with Xceed Deflated, as data type LogDataFormat, using
    ''' the configured URL, proxy, LiveLink ID, conditional session key, entity ID and POS type. It
    ''' has no Try, so web and compression exceptions reach the caller, which SendStartupInfo
    ''' depends on.
    ''' </summary>
    Private Function SendLogInfo(ByVal LogDataSet As DataSet) As Boolean
        GetLease(True)
        Dim ReturnValue As Boolean = False
        If HasConditionalLease() OrElse Is_OK_To_Send() Then
            If _conditionalSessionKey <> String.Empty Then
                Dim myWebService As New LiveLinkWebService()
                Dim response As LiveLinkResponse
                Dim posType As String
                posType = LiveLinkConfiguration.POSType.Trim()
                myWebService.Url = LiveLinkConfiguration.WebService_URL
                LoadProxy(myWebService)
                ' At most two calls are made. Success returns True. TerminalLicenseExpired on the
                ' first attempt expires and renews the lease and calls again, re-reading
                ' _conditionalSessionKey. If the second reply is also TerminalLicenseExpired, no
                ' renewal happens, the loop ends and the result is False. Any other code stops at
                ' once with False.
                For attempt As Integer = 1 To 2
                    response = myWebService.Send_POSData2(_liveLinkID, _conditionalSessionKey, LogDataFormat, CompressDataSet(LogDataSet, CompressionFormat.Xceed, Xceed.Compression.CompressionMethod.Deflated), CInt(EntityID), posType)
                    Select Case response.ResponseCode
                        Case POS.Common.eRetailer.LiveLinkResponseCode.Success
                            ReturnValue = True
                            ' On success, the server's message-waiting flag is kept in
                            ' _messageWaiting for later use, and the last-successful-communication
                            ' time is updated.
                            _messageWaiting = response.ResponseMessageWaiting
                            UpdateLastSuccessfulCommunication()
                            Exit For
                        Case POS.Common.eRetailer.LiveLinkResponseCode.TerminalLicenseExpired
                            If attempt = 1 Then
                                ExpireLease()
                                GetLease(True)
                            End If
                        Case Else
                            ReturnValue = False
                            Exit For
                    End Select
                Next
            End If
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds one DataSet holding the start time, product version and startup path, plus machine
    ''' details from clsSysInfo, then sends it. It returns True and sets _startupSent only when the
    ''' send succeeds. Every other path leaves the function without a Return and so yields False.
    ''' </summary>
    Public Function SendStartupInfo() As Boolean Implements ILiveLinkCore.SendStartupInfo
        Dim LogDS As DataSet
        Dim sMessage As String

        'Creates a log for Live Link Startup information
        LogDS = New DataSet
        CreateLogTable(LogDS)
        ' The start time is written twice, first in local time and then converted to UTC, both in
        ' 24-hour day-month-year format.
        sMessage = "Live Link was started at " & Format(LiveLinkStartTime, "dd-MMM-yyyy HH:mm:ss") & " (" & Format(LiveLinkStartTime.ToUniversalTime, "dd-MMM-yyyy HH:mm:ss") & " UTC)"
        AddLogInfo(LogDS, SessionMessage.msg_Information, "Live Link started", sMessage)
        AddLogInfo(LogDS, SessionMessage.msg_Information, "Live Link Version", Windows.Forms.Application.ProductVersion)
        AddLogInfo(LogDS, SessionMessage.msg_Information, "Live Link Directory", Windows.Forms.Application.StartupPath)

        Try
            ' The auto-activation store number row is added only when a store number argument was
            ' supplied.
            If Not String.IsNullOrEmpty(_argumentStoreNumber) Then AddLogInfo(LogDS, SessionMessage.msg_Information, "Auto-Activation Store Number", _argumentStoreNumber)

            Dim SysInfo As New clsSysInfo

            AddLogInfo(LogDS, SessionMessage.msg_Information, "Computer Name", CStr(SysInfo.ComputerName))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "Computer Manufacturer", CStr(SysInfo.Manufacturer))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "Computer Model", CStr(SysInfo.Model))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "OS Name", CStr(SysInfo.OsName))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "OS Version", CStr(SysInfo.OSVersion))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "System Type", CStr(SysInfo.SystemType))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "Total Physical Memory", CStr(SysInfo.TotalPhysicalMemory))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "Windows Directory", CStr(SysInfo.WindowsDirectory))
            ' Each .NET row holds the registry Install value for that framework version, or the
            ' text "Unknown".
            AddLogInfo(LogDS, SessionMessage.msg_Information, "DotNet 1.1 Installed", IsDotNetInstalled("1.1.4322"))
            AddLogInfo(LogDS, SessionMessage.msg_Information, "DotNet 2.0 Installed", IsDotNetInstalled("2.0.50727"))

            ' Disk rows are added only for disks whose description is not blank, so a machine with
            ' one fixed disk sends one disk row.
            If SysInfo.FixedDisk1 <> "" Then AddLogInfo(LogDS, SessionMessage.msg_Information, "Fixed Disk 1", CStr(SysInfo.FixedDisk1))
            If SysInfo.FixedDisk2 <> "" Then AddLogInfo(LogDS, SessionMessage.msg_Information, "Fixed Disk 2", CStr(SysInfo.FixedDisk2))
            If SysInfo.FixedDisk3 <> "" Then AddLogInfo(LogDS, SessionMessage.msg_Information, "Fixed Disk 3", CStr(SysInfo.FixedDisk3))

            SysInfo = Nothing
        Catch ex As Exception
            ' Rows added before the failure stay in the DataSet. One error row is appended, and
            ' the startup information is still sent below.
            LogStatus("", ex.Message)
            AddLogInfo(LogDS, SessionMessage.msg_Error, "System Info", "Unable to retrieve system information")
        End Try

        Try
            ' When SendLogInfo returns False, because there is no lease, no session key or the
            ' server rejected the data, execution falls through to the end and the method returns
            ' False without setting _startupSent.
            If SendLogInfo(LogDS) Then
                _startupSent = True
                Return True
            End If
        Catch e As Net.WebException
            LogStatus("Error", e.Message)
            ' Only web failures trigger BackOffCommunications. Any other exception is just logged
            ' as a status message.
            BackOffCommunications(False, -1)
        Catch
            LogStatus("Error", "Unable to send Startup Info")
        End Try

    End Function

    ''' <summary>
    ''' Reads the Install value under HKLM Software\Microsoft\NET Framework Setup\NDP\v plus the
    ''' given version, passing "Unknown" to RegRead as the fallback text. The result is returned as
    ''' a string so it can go straight into a log row.
    ''' </summary>
    Private Function IsDotNetInstalled(ByVal version As String) As String
        Dim RetVersionInfo As String = RegRead(Registry.LocalMachine, "Software\Microsoft\NET Framework Setup\NDP\v" & version, "Install", "Unknown")

        Return RetVersionInfo
    End Function

    Private Function SavePOSCommandData(ByVal commandData As String, ByVal messageID As Integer) As Boolean
        ' DORLEZA takes priority over the POS command-data store. With neither enabled, the data is
        ' treated as handled and True is returned.
        If LiveLinkConfiguration.DorlezaEnabled Then
            Return HandleDORLEZACommandData(commandData, messageID)
        ElseIf LiveLinkConfiguration.LiveLinkPOSCommandDataEnabled Then
            Return HandlePOSCommandData(commandData, messageID)
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Stores the raw request under the command group "POSCommand", keyed by the message ID as
    ''' text, with both timestamps set to now. It then purges that group's entries older than
    ''' DaysBeforeObsolete, unless the setting is 0. A null or empty request is logged and rejected
    ''' with False. An exception in either the insert or the purge returns False, even if the insert
    ''' already succeeded.
    ''' </summary>
    Private Function HandlePOSCommandData(ByVal request As String, ByVal messageID As Integer) As Boolean
        Dim retVal As Boolean = True
        Dim commandGroupText As String = "POSCommand"
        Try
            If String.IsNullOrEmpty(request) Then
                LogEvent(EventLogEntryType.Error, "Failed to parse POS command data:[{0}]", request)
                Return False
            End If
            POSCommandService.InsertData(New POSCommandData(Nothing, commandGroupText, CStr(messageID), request, String.Empty, DateTime.Now, DateTime.Now))
            If LiveLinkConfiguration.DaysBeforeObsolete <> 0 Then POSCommandService.DeleteObsoleteData(LiveLinkConfiguration.DaysBeforeObsolete, commandGroupText)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred handling POS command data:[{0}]. Exception: {1}", request, ex.ToString())
            retVal = False
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Dispatches a server command by the trimmed, upper-cased POS type. The result starts as True,
    ''' so a POS type other than COMPRIS or IPOS, or a Compris keyword other than SOD, EOD or
    ''' PDDFILES, does nothing and reports success. Every exception is caught at the end and turns
    ''' the result into False.
    ''' </summary>
    Private Function SendPOSCommand(ByVal command As String, ByVal messageID As Integer) As Boolean
        Dim posType As String = LiveLinkConfiguration.POSType.Trim.ToUpper
        Dim returnValue As Boolean = True
        Try

            ' With DORLEZA enabled the function returns here, so the fingerprint step at the end never
            ' runs for that command.
            If LiveLinkConfiguration.DorlezaEnabled Then
                returnValue = HandleDORLEZACommand(command, messageID)
                Return returnValue
            Else
                Select Case posType
                    Case "COMPRIS"
                        ' A missing Compris configuration throws here. The outer Catch logs it and
                        ' returns False.
                        If Not _importConfigurationList.ContainsKey(LiveLinkImportType.Compris) Then Throw New Exception("Compris is not enabled, can not process POS command")
                        Dim compriscfg = DirectCast(_importConfigurationList(LiveLinkImportType.Compris), ComprisConfiguration)

                        ' A new ComprisActiveX is built for every command from the configured SOD
                        ' and EOD keys, the pre and post scripts, and the register count.
                        Dim comprisActive As New ComprisActiveX(LiveLinkConfiguration.ComprisActiveMeKeySOD, LiveLinkConfiguration.ComprisActiveMeKeyEOD, LiveLinkConfiguration.ComprisActiveScriptPreSOD, LiveLinkConfiguration.ComprisActiveScriptPostSOD, LiveLinkConfiguration.ComprisActiveScriptPreEOD, LiveLinkConfiguration.ComprisActiveScriptPostEOD, LiveLinkConfiguration.ComprisActiveRegisterCount)

                        ' The command is semicolon separated. The first part selects the action,
                        ' and for EOD an optional second part can be NOCHECK.
                        Dim parts = command.Split(";"c)
                        Select Case parts(0).ToUpper
                            Case "SOD"
                                LogStatus("Message", "Sending SOD to POS")
                                LogEvent("Received SOD command from server. Sending to POS", EventLogEntryType.Information, 0)
                                Dim ResponseList() As Object = Nothing
                                Dim Line As Integer = 1
                                Dim s As String = String.Empty
                                Dim FailureCount As Integer
                                Dim FailureLineNumber As Integer
                                Try
                                    ' SendOpen fills ResponseList with one status per terminal, in
                                    ' terminal order.
                                    Select Case comprisActive.SendOpen(ResponseList)
                                        Case ComprisStatusSOD.Success
                                            If ResponseList Is Nothing Then
                                                compriscfg.RaisePOSError("Failed to send START OF DAY", ComprisActiveMessageType.SOD, ComprisActiveErrorType.NoResult, Nothing)
                                                returnValue = False
                                                ' This Exit Select leaves only the SendOpen Select,
                                                ' skipping the per-terminal loop, so the result
                                                ' stays False.
                                                Exit Select
                                            End If
                                            Dim offlineTerminals As New List(Of Short)
                                            ' Each entry is converted to Integer. Zero means sent,
                                            ' and any other value marks the terminal at that
                                            ' 1-based position as failed. For example, {0, 5, 0}
                                            ' fails terminal 2: FailureCount becomes 1, the
                                            ' offline list is {2}, a TerminalFailure error is
                                            ' raised with that list, and then a Generic error
                                            ' naming terminal #2 follows. Two or more failures
                                            ' produce the "multiple terminals" message instead.
                                            For Each iResponse As Integer In ResponseList
                                                If iResponse = 0 Then
                                                    LogStatus("Message", "Terminal #" & Line & " - SENT")
                                                Else
                                                    LogStatus("Message", "Terminal #" & Line & " - FAILED")
                                                    returnValue = False
                                                    FailureCount += 1
                                                    FailureLineNumber = Line
                                                    offlineTerminals.Add(CShort(Line))
                                                End If
                                                Line = Line + 1
                                            Next
                                            If offlineTerminals.Count > 0 Then
                                                compriscfg.RaisePOSError(Nothing, ComprisActiveMessageType.SOD, ComprisActiveErrorType.TerminalFailure, offlineTerminals)
                                            Else
                                                LogEvent("Successfullly Sent SOD server command to POS", EventLogEntryType.Information, 0)
                                            End If
                                            If FailureCount = 1 Then
                                                compriscfg.RaisePOSError("Failed to send START OF DAY to terminal #" & FailureLineNumber, ComprisActiveMessageType.SOD, ComprisActiveErrorType.Generic, Nothing)
                                            ElseIf FailureCount > 1 Then
                                                compriscfg.RaisePOSError("Failed to send START OF DAY to multiple terminals", ComprisActiveMessageType.SOD, ComprisActiveErrorType.Generic, Nothing)
                                            End If
                                        ' An already open day is still reported as a POS error,
                                        ' but the command counts as successful.
                                        Case ComprisStatusSOD.DayAlreadyOpen
                                            compriscfg.RaisePOSError("Failed to send START OF DAY. Day is already open!", ComprisActiveMessageType.SOD, ComprisActiveErrorType.DayAlreadyOpen, Nothing)
                                            returnValue = True
                                        Case ComprisStatusSOD.Failure
                                            compriscfg.RaisePOSError("Failed to send START OF DAY. Got failure response.", ComprisActiveMessageType.SOD, ComprisActiveErrorType.NoResponse, Nothing)
                                            returnValue = False
                                        Case Else
                                            compriscfg.RaisePOSError("Failed to send START OF DAY", ComprisActiveMessageType.SOD, ComprisActiveErrorType.Generic, Nothing)
                                            returnValue = False
                                    End Select
                                Catch ex As Exception
                                    LogEvent("Exception: [SendPOSCommand] - (" & posType & ") - " & ex.Message, EventLogEntryType.Error, 0)
                                    LogStatus("Message", "SOD Exception - " & ex.Message)
                                    compriscfg.RaisePOSError("Failed to send START OF DAY.", ComprisActiveMessageType.SOD, ComprisActiveErrorType.Exception, Nothing)
                                    returnValue = False
                                End Try

                            Case "EOD"
                                LogStatus("Message", "Sending EOD to POS")
                                LogEvent("Received EOD command from server. Sending to POS", EventLogEntryType.Information, 0)
                                Try
                                    ' The pre-checks are skipped completely when the
                                    ' ignore-open-orders-or-offline-terminals setting is on.
                                    ' Otherwise both online status and open orders are queried
                                    ' before the NOCHECK test is applied.
                                    If Not LiveLinkConfiguration.ComprisProcessEODIgnoreOpenOrdersOrOfflineTerminals Then
                                        Dim offlineTerminals = comprisActive.CheckOnlineStatus()
                                        Dim hasOpenOrders = comprisActive.CheckOpenOrders()

                                        ' Only a second part equal to NOCHECK, in any case (for
                                        ' example "EOD;nocheck"), skips the offline-terminal
                                        ' check. The open-orders check below still applies.
                                        If Not parts.Length > 1 OrElse Not parts(1).ToUpper = "NOCHECK" Then
                                            If offlineTerminals IsNot Nothing Then
                                                'has offline teminals, do not send EOD
                                                LogEvent("Info: There are terminals offline. Cannot send EOD", EventLogEntryType.Warning, 0)
                                                compriscfg.RaisePOSError("There are terminals offline. Cannot send END OF DAY", ComprisActiveMessageType.EOD, ComprisActiveErrorType.TerminalsOffline, offlineTerminals)
                                                returnValue = False
                                                ' This Exit Select leaves the keyword Select, so
                                                ' SendClose is never called. Execution continues to
                                                ' the fingerprint step with the result False.
                                                Exit Select
                                            End If
                                        End If

                                        If hasOpenOrders Then
                                            'has open order, do not send EOD
                                            LogEvent("Info: There are currently open orders. Cannot send EOD", EventLogEntryType.Warning, 0)
                                            compriscfg.RaisePOSError("There are currently open orders. Cannot send END OF DAY", ComprisActiveMessageType.EOD, ComprisActiveErrorType.OrdersOpen, Nothing)
                                            returnValue = False
                                            Exit Select
                                        End If
                                    End If

                                    Dim ResponseList() As Object = Nothing
                                    Dim Line As Integer = 1
                                    Dim FailureCount As Integer = 0
                                    Dim FailureLineNumber As Integer = 0
                                    ' SendClose reports terminals the same way as SendOpen. A zero
                                    ' entry is sent and a non-zero entry is a failed terminal at
                                    ' that 1-based position, with the same single versus multiple
                                    ' failure messages. EOD has no already-open style case, so any
                                    ' status other than Success is a failure.
                                    Select Case comprisActive.SendClose(ResponseList)
                                        Case ComprisStatusEOD.Success
                                            If ResponseList Is Nothing Then
                                                compriscfg.RaisePOSError("Failed to send END OF DAY", ComprisActiveMessageType.EOD, ComprisActiveErrorType.NoResult, Nothing)
                                                returnValue = False
                                                ' With Success but no response list, this leaves the
                                                ' SendClose Select and the result stays False.
                                                Exit Select
                                            End If
                                            Dim offlineTerminals As New List(Of Short)
                                            For Each iResponse As Integer In ResponseList
                                                If iResponse = 0 Then
                                                    LogStatus("Message", "Terminal #" & Line & " - SENT")
                                                Else
                                                    LogStatus("Message", "Terminal #" & Line & " - FAILED")
                                                    returnValue = False
                                                    FailureCount += 1
                                                    FailureLineNumber = Line
                                                    offlineTerminals.Add(CType(Line, Short))
                                                End If
                                                Line = Line + 1
                                            Next
                                            If offlineTerminals.Count > 0 Then
                                                compriscfg.RaisePOSError(Nothing, ComprisActiveMessageType.EOD, ComprisActiveErrorType.TerminalFailure, offlineTerminals)
                                            Else
                                                LogEvent("Successfullly Sent EOD server command to POS", EventLogEntryType.Information, 0)
                                            End If
                                            If FailureCount = 1 Then
                                                compriscfg.RaisePOSError("Failed to send END OF DAY to terminal #" & FailureLineNumber, ComprisActiveMessageType.EOD, ComprisActiveErrorType.Generic, Nothing)
                                            ElseIf FailureCount > 1 Then
                                                compriscfg.RaisePOSError("Failed to send END OF DAY to multiple terminals", ComprisActiveMessageType.EOD, ComprisActiveErrorType.Generic, Nothing)
                                            End If
                                        Case ComprisStatusEOD.Failure
                                            compriscfg.RaisePOSError("Failed to send END OF DAY. Got failure response.", ComprisActiveMessageType.EOD, ComprisActiveErrorType.NoResponse, Nothing)
                                            returnValue = False
                                        Case Else
                                            compriscfg.RaisePOSError("Failed to send END OF DAY.", ComprisActiveMessageType.EOD, ComprisActiveErrorType.Generic, Nothing)
                                            returnValue = False
                                    End Select
                                Catch ex As Exception
                                    LogEvent("Exception: [SendPOSCommand] - (" & posType & ") - " & ex.Message, EventLogEntryType.Error, 0)
                                    LogStatus("Message", "EOD Exception - " & ex.Message)
                                    compriscfg.RaisePOSError("Failed to send END OF DAY.", ComprisActiveMessageType.EOD, ComprisActiveErrorType.Exception, Nothing)
                                    returnValue = False
                                End Try

                            Case "PDDFILES"
                                ' Registers the PDD files DLL. The result stays True unless an
                                ' exception reaches the outer Catch.
                                ComprisInterop.RegisterPddFilesDLL(True)
                        End Select
                    Case "IPOS"

                        ' A missing iPOS configuration returns False at once and skips the
                        ' fingerprint step.
                        If Not _importConfigurationList.ContainsKey(LiveLinkImportType.iPOS) Then
                            Return False
                        End If

                        Dim configuration = DirectCast(Me._importConfigurationList(LiveLinkImportType.iPOS), iPOSConfiguration)

                        ' UpdatingDatabase acts as a busy flag. A command that arrives while an
                        ' update is running is refused, and the fingerprint step is skipped.
                        If configuration.UpdatingDatabase Then
                            LogEvent("Error: iPOS database update in progress, cannot action remote update.", EventLogEntryType.Error, 0)
                            Return False
                        End If

                        Try
                            ' The flag is set before the update starts and cleared in Finally, so
                            ' a failed or throwing update still frees it for the next command.
                            configuration.UpdatingDatabase = True
                            SetStatus("Updating iPOS...")
                            ' The iPOS update uses _sessionKey, not the conditional session key
                            ' that the log sending uses.
                            Dim result = iPOSUpdateHelper.ProcessUpdate(command, _liveLinkID, _sessionKey, CInt(EntityID))
                            If Not result Then
                                returnValue = False
                            End If
                        Catch ex As Exception
                            LogEvent(EventLogEntryType.Error, "Exception: [iPOS Update Command] - ({0}) - {1}", posType, ex.ToString())
                            returnValue = False
                        Finally
                            configuration.UpdatingDatabase = False
                            SetStatus("")
                        End Try

                End Select
            End If
            ' Every command that reaches this point is also offered to the ZK fingerprint device
            ' when one is configured, including Compris and iPOS commands. A False from the device
            ' makes the whole result False, but a True never clears an earlier failure.
            If _importConfigurationList.ContainsKey(LiveLinkImportType.ZKFingerprint) Then
                Dim fingerpinterConfiguration = DirectCast(_importConfigurationList(LiveLinkImportType.ZKFingerprint), ZKFingerprintConfiguration)

                If fingerpinterConfiguration.Fingerprint Is Nothing Then
                    ' The device object is created on first use with the entity ID, configured IP
                    ' and port, and stored on the configuration so later commands reuse it.
                    fingerpinterConfiguration.Fingerprint = New zkFingerPrint(EntityID, LiveLinkConfiguration.ZKFingerprintIP, LiveLinkConfiguration.ZKFingerprintPort, 1)
                End If
                If Not fingerpinterConfiguration.Fingerprint.ProcessCommand(command) Then returnValue = False
            End If
        Catch ex As Exception
            LogEvent("Exception: [SendPOSCommand] - (" & posType & ") - " & ex.Message, EventLogEntryType.Error, 0)
            LogStatus("Message", "POS Command Error - " & ex.Message)
            returnValue = False
        End Try
        Return returnValue
    End Function


    ''' <summary>
    ''' Parses semicolon-separated key=value fields, honouring quoted fields, into settings, then
    ''' saves them all. Each field is split only at its first '=', so "Key=a=b" sets Key to "a=b". A
    ''' field with no '=' throws MalformedLineException, for example an empty field left by a
    ''' trailing semicolon. Because all parsing finishes before any SetSetting call, that error
    ''' writes nothing and returns False. Empty input sets nothing, still saves, and returns True.
    ''' </summary>
    Private Function WriteNewConfigSettings(ByVal newConfigs As String) As Boolean
        Try
            Dim csvLines As List(Of String())

            csvLines = New List(Of String())()

            'Convert to string array
            Using config As New System.IO.StringReader(newConfigs)
                Using csvParser As New FileIO.TextFieldParser(config)
                    csvParser.TextFieldType = FileIO.FieldType.Delimited
                    csvParser.Delimiters = New String() {";"}
                    csvParser.HasFieldsEnclosedInQuotes = True

                    While Not csvParser.EndOfData
                        Dim csvSplitFields() As String = csvParser.ReadFields()

                        For Each field In csvSplitFields
                            Dim csvSplitKeyAndValue As String() = field.Split(New Char() {"="c}, 2)

                            If csvSplitKeyAndValue.Length = 2 Then
                                csvLines.Add(csvSplitKeyAndValue)
                            Else
                                Throw New FileIO.MalformedLineException(String.Format("Unable to split field [{0}]", field))
                            End If
                        Next
                    End While
                End Using
            End Using

            'Write lines to config file
            For Each line In csvLines
                ' Keys and values are applied in the order they were received, so a key that
                ' appears twice ends with its last value.
                MxAppSettingsBase.SetSetting(line(0), line(1))
            Next

            ' Save runs once after every setting has been applied, and any failure here is logged
            ' as a warning and returns False.
            MxAppSettingsBase.Save()

            Return True
        Catch e As Exception
            LogEvent("Error writing new config settings." & vbNewLine & vbNewLine & "Error: " & e.Message, EventLogEntryType.Warning, 0)
            Return False
        End Try
    End Function

End Class
