Imports System.Data.SqlClient
Imports System.IO
Imports Brinofen.BusinessObjects
Imports Brinofen.LiveLink.Data
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Common
Imports Brinofen.POS.PAR
Imports RENVATEC.Utilities
Imports MessageKind = Brinofen.Services.BaseSystem.Polling.LiveLinkResponseCode
Imports MessageStatus = Brinofen.Services.BaseSystem.Polling.RetrieveMessageStatus

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

    ''' <summary>
    ''' Fetches the messages the server holds for this LiveLink, one a call: ResponseNumber is the
    ''' message id (0 when none is left) and ResponseString is "Kind|payload", Kind naming a
    ''' Polling.LiveLinkResponseCode. Each call reports how the previous message was handled.
    ''' </summary>
    Public Sub RetrieveMessage() Implements ILiveLinkCore.RetrieveMessage
        GetLease(True)
        If _sessionKey = String.Empty Then Return
        Dim webService As New LiveLinkWebService() With {.Url = LiveLinkConfiguration.WebService_URL}
        LoadProxy(webService)
        ' The two values sent with each request describe the message handled just before it. Both
        ' start at 0, so the first request reports nothing. If message 17 is handled successfully,
        ' the next request sends 17 with Success.
        Dim messageId As Integer = 0
        Dim status As Integer = 0
        Try
            Do
                ' The loop makes one request per message. It ends only when a response is not
                ' Success, when no message id comes back, or when an exception is thrown. Every
                ' response also updates _messageWaiting.
                Dim response As eRetailer.LiveLinkResponse = webService.RetrieveMessage(_liveLinkID, _sessionKey, messageId, status)
                _messageWaiting = response.ResponseMessageWaiting
                If response.ResponseCode <> eRetailer.LiveLinkResponseCode.Success Then
                    ' The non-Success response goes to the shared response handling, and the loop
                    ' ends without another request.
                    ProcessResponse(response)
                    Return
                End If
                ' The request that returns no message still carries the outcome of the last
                ' handled message. Stopping here loses no report.
                If response.ResponseNumber <= 0 Then Return
                messageId = CInt(response.ResponseNumber)
                ' A null ResponseString becomes empty, so message(0) always exists and the payload
                ' is then empty. The limit of 2 keeps any later bars inside the payload:
                ' "POSCommand|a|b" gives kind "POSCommand" and payload "a|b".
                Dim message() As String = If(response.ResponseString, String.Empty).Split(New Char() {"|"c}, 2)
                Dim payload As String = If(message.Length > 1, message(1), String.Empty)
                Dim kind As MessageKind
                ' The kind name is matched without regard to case. An unknown name leaves handled
                ' False, and that message is reported as NotSuccessful. A numeric kind string also
                ' parses, and a number that matches no Case reaches Case Else.
                Dim handled As Boolean = [Enum].TryParse(message(0), True, kind)
                LogStatus("Message", $"Message {messageId}: {message(0)}")
                If handled Then
                    Select Case kind
                        Case MessageKind.POSCommand
                            handled = SendPOSCommand(payload, messageId)
                        Case MessageKind.POSCommandData
                            handled = SavePOSCommandData(payload, messageId)
                        Case MessageKind.ChangeConfigsInMemory, MessageKind.ChangeConfigsPermanent
                            handled = WriteNewConfigSettings(payload)
                        ' This branch and the next three leave handled True, so they are reported
                        ' as successful whatever their calls do.
                        Case MessageKind.GetConfiguration
                            RefreshConfiguration()
                        Case MessageKind.GetStatus
                            SendSystemInfo()
                        Case MessageKind.RetrieveOfflineCashupInfo
                            ' A handler that throws ends the loop through the Catch below. That
                            ' message's outcome is never sent, because outcomes only travel with
                            ' the next request.
                            RetrieveOfflineCashupInfo(messageId)
                        Case MessageKind.Restart
                            RestartLiveLink()
                        Case Else
                            handled = False
                    End Select
                End If
                ' This status and messageId are sent with the next request at the top of the loop.
                status = If(handled, MessageStatus.Success, MessageStatus.NotSuccessful)
            Loop
        Catch ex As Exception
            ' Any exception ends the whole retrieval loop, not just the message being handled.
            LogEvent(EventLogEntryType.Error, "Exception occurred retrieving messages. Exception: {0}", ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Applies the offline cash-up data the server holds for this store: the message's record when
    ''' a message names one, else the current one.
    ''' </summary>
    Private Sub RetrieveOfflineCashupInfo(ByVal messageId As Integer)
        ' The helper returns Nothing when there is no session key or no positive EntityID. Nothing
        ' is requested in that case.
        Dim webService As LiveLinkWebService = OfflineCashupWebService()
        If webService Is Nothing Then Return
        Dim response As eRetailer.LiveLinkResponse
        ' When called from RetrieveMessage, the id is always positive, because non-positive
        ' numbers end that loop before dispatch.
        If messageId > 0 Then
            response = webService.GetOfflineCashupInfoByID(_liveLinkID, _sessionKey, EntityID, Date.Now, messageId)
        Else
            response = webService.GetOfflineCashupInfo(_liveLinkID, _sessionKey, EntityID, Date.Now)
        End If
        If response.ResponseCode <> eRetailer.LiveLinkResponseCode.Success Then
            ProcessResponse(response)
        ElseIf response.ResponseCompressedData IsNot Nothing Then
            ' The server sends the cash-up data as a GZip-compressed
            ' OfflineCashManagementServerToClient object.
            OfflineCashup.ProcessOfflineCashupFromServer(DecompressObject(Of OfflineCashManagementServerToClient)(response.ResponseCompressedData, CompressionFormat.GZip))
            LogStatus("", "Offline cash-up information received")
        End If
    End Sub

    Private Sub RetrieveOfflineCashupSettings()
        Dim webService As LiveLinkWebService = OfflineCashupWebService()
        If webService Is Nothing Then Return
        Dim response As eRetailer.LiveLinkResponse = webService.GetOfflineCashupSettings(_liveLinkID, _sessionKey, EntityID, Date.Now)
        If response.ResponseCode <> eRetailer.LiveLinkResponseCode.Success Then
            ProcessResponse(response)
        ElseIf response.ResponseCompressedData IsNot Nothing Then
            ' The flag is set only on a Success response that carries data. Failures and empty
            ' responses leave its previous value in place.
            _offlineCashupSetupSettingsRetrieved = OfflineCashup.ProcessOfflineSettingsFromServer(DecompressObject(Of OfflineCashManagementServerToClient)(response.ResponseCompressedData, CompressionFormat.GZip))
            LogStatus("", "Offline cash-up settings received")
        End If
    End Sub

    ''' <summary>
    ''' Sends the next batch of offline cash-up records made at the store and marks them sent.
    ''' </summary>
    Private Sub ProcessOfflineCashup(ByVal importConfiguration As OfflineCashupSendConfiguration)
        Dim batch As OfflineCashManagementClientToServerList = OfflineCashup.GetBatchToSend()
        ' An empty batch returns before any lease or web call is made.
        If batch.Count = 0 Then Return
        Dim webService As LiveLinkWebService = OfflineCashupWebService()
        If webService Is Nothing Then Return
        Dim response As eRetailer.LiveLinkResponse = webService.SendOfflineCashupInfo(_liveLinkID, _sessionKey, EntityID, CompressObject(batch, CompressionFormat.GZip))
        If response.ResponseCode = eRetailer.LiveLinkResponseCode.Success Then
            ' Records are marked sent only after a Success response. On failure or exception,
            ' nothing in the batch is marked.
            OfflineCashup.MarkBatchAsSent(batch)
            importConfiguration.SetStatusMessage($"Sent {batch.Count} offline cash-up record(s)")
        Else
            ProcessResponse(response)
        End If
    End Sub

    Private Function OfflineCashupWebService() As LiveLinkWebService
        GetLease(True)
        ' An EntityID of 0 or less also yields Nothing. Every caller checks for Nothing before
        ' using the client.
        If _sessionKey = String.Empty OrElse EntityID <= 0 Then Return Nothing
        ' A new client is built on each call with the configured URL and proxy.
        Dim webService As New LiveLinkWebService() With {.Url = LiveLinkConfiguration.WebService_URL}
        LoadProxy(webService)
        Return webService
    End Function

    ''' <summary>
    ''' With the TLD server the listener that Start began imports as records arrive, and each poll
    ''' runs its status check, which recovers days again by its rules. Otherwise each
    ''' poll imports the exported PAR files in PARImportFilePath and moves each to
    ''' PARArchiveFolderPath.
    ''' </summary>
    Private Sub ProcessPar(ByVal importConfiguration As PARExaltConfiguration)
        If importConfiguration.UseTLDServer Then
            ' With the TLD server selected, no files are read here, even when the server object is
            ' missing.
            If importConfiguration.TLDServer IsNot Nothing Then importConfiguration.TLDServer.CheckStatus()
            Return
        End If
        ' The ParFile is built once and kept on the configuration, so later polls reuse it with
        ' the connection string it was first given.
        If importConfiguration.ImportFile Is Nothing Then importConfiguration.ImportFile = New ParFile(LiveLinkConfiguration.ConnectionString)
        ' The archive folder is created before any move. If it already exists, this call does
        ' nothing.
        Directory.CreateDirectory(LiveLinkConfiguration.PARArchiveFolderPath)
        ' Every file in the folder is taken, with no filter. A file whose import returns False
        ' stays in place, so the next poll tries it again.
        For Each fileName As String In Directory.GetFiles(LiveLinkConfiguration.PARImportFilePath)
            importConfiguration.SetStatusMessage("Importing " & Path.GetFileName(fileName))
            If importConfiguration.ImportFile.Import(fileName) Then
                ' File.Move throws if the archive already holds a file of that name. With no Try
                ' here, that ends the loop and the exception reaches the caller.
                File.Move(fileName, Path.Combine(LiveLinkConfiguration.PARArchiveFolderPath, Path.GetFileName(fileName)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the Breeze DEM loader, then imports each day from BreezeDaysToRecoverOnStartUp days ago
    ''' (BreezeDaysToReprocess after the first poll) up to today, oldest first.
    ''' </summary>
    Private Sub ProcessBreeze(ByVal importConfiguration As Brinofen.POS.Breeze.BreezeImportConfiguration)
        ' The entity ID is read outside the Try, so an exception from GetEntityId reaches the
        ' caller without being logged.
        Dim localEntityID = GetEntityId()
        Try
            SetStatus("Processing...")
            ' The repositories are registered before the BreezePOS object is built and loads its
            ' data.
            Brinofen.POS.Breeze.Data.BreezeFactory.RegisterRepositories()
            importConfiguration.Import = New Brinofen.POS.Breeze.BreezePOS()
            importConfiguration.Import.LoadData()
            ' FirstPollComplete is only read here, not set, so which setting applies depends on
            ' other code. With a value of 3, d runs 3, 2, 1, 0, which covers four days ending
            ' today.
            Dim days As Integer = If(importConfiguration.FirstPollComplete, importConfiguration.DaysToReprocess, importConfiguration.DaysToRecoverOnStartUp)
            For d As Integer = days To 0 Step -1
                Dim dateToProcess As Date = Date.Today.AddDays(-d)
                LogStatus("", "Breeze processing " & dateToProcess.ToString("dd-MMM-yyyy"))
                importConfiguration.Import.Process(localEntityID, dateToProcess)
                ' Cancel is checked only after a day finishes, so the day in progress always
                ' completes.
                If CancelFlag Then
                    LogStatus("", "User cancelled processing")
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            ' Clearing the import means every poll builds and loads a new BreezePOS.
            importConfiguration.Import = Nothing
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessNAXML(ByVal importConfiguration As Brinofen.POS.NAXML.NAXMLImportConfiguration)
        Try
            SetStatus("Processing...")
            ' The two imports run in order. If the first throws, the movement import is skipped on
            ' this poll.
            importConfiguration.Import = New Brinofen.POS.NAXML.NAXMLPOS()
            importConfiguration.Import.Process()
            importConfiguration.MovementImport = New Brinofen.POS.NAXML.NAXMLMovement()
            importConfiguration.MovementImport.Process()
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessRetalix(ByVal importConfiguration As Brinofen.POS.Retalix.RetalixImportConfiguration)
        ' GetEntityId is called outside the Try, so its exceptions are not logged or caught here.
        Dim localEntityID = GetEntityId()
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New Brinofen.POS.Retalix.RetalixPOS()
            importConfiguration.Import.ProcessData(localEntityID)
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessNewPOSTLD(ByVal importConfiguration As Brinofen.POS.NewPOSTLD.NewPOSTLDImportConfiguration)
        ' As with the other imports, a new object is built on every poll and kept on the
        ' configuration afterwards.
        Dim localEntityID = GetEntityId()
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New Brinofen.POS.NewPOSTLD.NewPOSTLD()
            importConfiguration.Import.ProcessExportXmlFiles(localEntityID)
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the store a Compris POS command that failed (SendPOSCommand): the text that
    ''' ComprisActiveErrorMessagesFile holds for it, else the error's own tooltip.
    ''' </summary>
    Private Sub ComprisPOSError(ByVal sender As Object, ByVal e As Brinofen.POS.Compris.ComprisPOSErrorEventArgs)
        ' The message file is loaded again on every error event. When it yields nothing, or has no
        ' entry for this message and error type, the tooltip text is shown instead.
        Dim messages As Brinofen.POS.Compris.ComprisActiveMessages = Brinofen.POS.Compris.ComprisActiveMessages.LoadMessages(LiveLinkConfiguration.ComprisActiveErrorMessagesFile)
        Dim message = If(messages Is Nothing, Nothing, messages.GetMessage(e.MessageType, e.ErrorType))
        ' The form runs its own message loop on a new thread, so the event handler returns at
        ' once. Being a background thread, it does not keep the process alive.
        Dim formThread As New Threading.Thread(
            Sub()
                If message Is Nothing Then
                    System.Windows.Forms.Application.Run(New Brinofen.POS.Compris.ComprisPOSMessage("Compris", e.ToolTip, String.Empty, String.Empty, e.TerminalList))
                Else
                    System.Windows.Forms.Application.Run(New Brinofen.POS.Compris.ComprisPOSMessage(message.dialogTitle, message.messageText, message.documentLink, message.documentLinkText, e.TerminalList))
                End If
            End Sub) With {.IsBackground = True}
        ' Windows Forms needs a single-threaded apartment, and that must be set before Start.
        formThread.SetApartmentState(Threading.ApartmentState.STA)
        formThread.Start()
    End Sub

    ''' <summary>
    ''' The tbSalesMain figures the awake message reports, by name. Synced holds the
    ''' SendDataHelper.Synced of each row.
    ''' </summary>
    Private Function GetAwakeData(ByVal dataName As String) As String
        Dim sql As String
        ' UnSynced is the default, which serves UnSyncedRecords. Other names override it where
        ' they need a different value.
        Dim synced As SendDataHelper.Synced = SendDataHelper.Synced.UnSynced
        Select Case dataName
            Case "TotalRecords"
                sql = "SELECT COUNT(*) FROM tbSalesMain"
            Case "UnSyncedRecords"
                sql = "SELECT COUNT(*) FROM tbSalesMain WHERE Synced = @Synced"
            Case "ErrorRecords"
                sql = "SELECT COUNT(*) FROM tbSalesMain WHERE Synced = @Synced"
                synced = SendDataHelper.Synced.Error
            Case "WrongEntity"
                sql = "SELECT COUNT(*) FROM tbSalesMain WHERE Synced = @Synced"
                synced = SendDataHelper.Synced.WrongEntity
            Case "DateLastRecord"
                ' This reads the PollDate of the row with the highest SalesMainID, which need not
                ' be the latest PollDate.
                sql = "SELECT PollDate FROM tbSalesMain WHERE SalesMainID = (SELECT MAX(SalesMainID) FROM tbSalesMain)"
            Case "DateLastSyncedRecord"
                sql = "SELECT PollDate FROM tbSalesMain WHERE SalesMainID = (SELECT MAX(SalesMainID) FROM tbSalesMain WHERE Synced = @Synced)"
                synced = SendDataHelper.Synced.Success
            Case Else
                ' An unknown name returns an empty string without touching the database.
                Return String.Empty
        End Select
        Try
            Using connection As New SqlConnection(LiveLinkConfiguration.ConnectionString)
                Using command As New SqlCommand(sql, connection)
                    ' The parameter is added for every query, including those that do not use
                    ' @Synced. SQL Server accepts an unused parameter.
                    command.Parameters.AddWithValue("@Synced", CInt(synced))
                    connection.Open()
                    ' When there are no rows or the value is NULL, Convert.ToString gives an empty
                    ' string. Dates come back in the thread's current culture.
                    Return Convert.ToString(command.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            LogEvent(EventLogEntryType.Warning, "Unable to read {0} for the awake message. Exception: {1}", dataName, ex.Message)
            ' A failure returns the same empty string as an unknown name or a missing row, so
            ' callers cannot tell these cases apart.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Runs on the SignalR background worker: the queued SignalR actions, one at a time, in order.
    ''' </summary>
    Private Sub ProcessSignalRBackgroundWorkQueue()
        ' GetConsumingEnumerable blocks while the queue is empty. The loop ends only after adding
        ' is marked complete and the queue has drained.
        For Each signalRAction As Action In _signalRBackgroundWorkQueue.GetConsumingEnumerable()
            Try
                signalRAction()
            Catch ex As Exception
                ' Only the message is logged, and the worker moves on to the next queued action.
                MxLogger.LogError(MxLogger.LogCategory.LiveLink, "SignalR action failed: {0}", ex.Message)
            End Try
        Next
    End Sub

End Class
