' Prepares the LiveLink core for work: it builds or patches the POS database and, when configured,
' the MRD database; sets the process-wide TLS protocol; and drives a SignalR client whose commands
' are all queued to one background worker and run in the order that queue yields them. It can also
' host a SignalR hub over OWIN that passes client connections on as lease refreshes and forwards
' shift validations to the web service. The remaining members turn DORLEZA payloads into stored or
' forwarded commands, look up entity names, ping the web service, and auto-activate a store by
' resolving its store number to one entity. Several methods share the lease fields _sessionKey,
' _conditionalSessionKey and _liveLinkID.
Imports System.Net
Imports System.Collections.Concurrent
Imports Microsoft.AspNet.SignalR
Imports Microsoft.AspNet.SignalR.Client
Imports Microsoft.Owin.Hosting
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Interfaces
Imports Brinofen.LiveLink.Interface
Imports RENVATEC.Utilities
Imports Brinofen.Services.LiveLink
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.BusinessObjects.LiveLink.Custom
Imports System.Threading
Imports System.ComponentModel
Imports Brinofen.LiveLink.Core.SignalR
Imports Brinofen.POS.Common.Composite
Imports Brinofen.DORLEZA.Producer
Imports System.Timers

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region "Definitions"


#End Region

#Region "Setup"

    ''' <summary>
    ''' Runs in stages: the POS schema (skipped for one POS type), the common setup, a patch driven
    ''' by a one-row sample of tbSalesMain, then MRD only when its key is configured. CheckDatabase
    ''' codes are handled as follows: 0 sets up tables on the existing database, 1 logs that the
    ''' server is unavailable, and 2 creates the database first; any other value does nothing.
    ''' </summary>
    Public Sub SetupDatabase() Implements Brinofen.LiveLink.Interface.ILiveLinkCore.SetupDatabase
        Dim blnUseODBCDBConnect As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect

        ' Trimmed and uppercased so that configuration casing or stray spaces don't change which
        ' branch runs below.
        Dim posEngine As String = LiveLinkConfiguration.POSType.Trim.ToUpper

        Dim strGatewayVersion As String = String.Empty

        ' For this one POS type the whole create-and-schema block is skipped; only the common
        ' setup and the schema patch run.
        If posEngine <> "PIXELPOINT" Then
            Select Case posEngine
                ' This engine goes straight to table setup with its configured gateway version and
                ' never checks for or creates the database itself.
                Case "MICROS"
                    strGatewayVersion = LiveLinkConfiguration.MicrosGatewayVersion.Trim.ToUpper()
                    SetupTablesAndStoredProcedures(blnUseODBCDBConnect, posEngine, strGatewayVersion)
                Case Else
                    Select Case CheckDatabase(blnUseODBCDBConnect, posEngine, Nothing)
                        Case 0
                            SetupTablesAndStoredProcedures(blnUseODBCDBConnect, posEngine, "")
                        Case 1
                            LogStatus("Error", "SQL Server is not running or installed")
                        Case 2
                            'Create Database
                            If CreateDatabase(blnUseODBCDBConnect, posEngine, Nothing) Then
                                LogStatus("Setup", "ObleTia database created")
                                ' Blocks the calling thread for 15 seconds before the schema is
                                ' built, so a fresh install makes SetupDatabase take at least that
                                ' long.
                                Thread.Sleep(15000)
                                If SetupTablesAndStoredProcedures(blnUseODBCDBConnect, posEngine, "") Then
                                    LogStatus("Setup", "ObleTia schema created.")
                                Else
                                    LogStatus("Error", "Unable to create the ObleTia schema")
                                End If
                            Else
                                LogStatus("Error", "Unable to create the ObleTia database")
                            End If
                    End Select
            End Select
        End If

        ' Runs for every POS type, even when a step above failed and only logged it; its outcome
        ' is not checked.
        _posCommon.SetupDatabase()

        'fix schema issue with tax 6 and 7

        Dim ds As DataSet = Nothing

        Try
            Dim strSQL As String
            Dim strError As String = String.Empty
            ' The one-row query differs by SQL dialect: one engine uses First, the rest use Top 1.
            ' Either way FixSchema gets a DataSet shaped like tbSalesMain while reading at most
            ' one row.
            Select Case posEngine.ToUpper()
                Case "PIXELPOINT"
                    strSQL = "Select First * from tbSalesMain"
                Case Else
                    strSQL = "Select Top 1 * from tbSalesMain"
            End Select
            ' FixSchema runs only when the query succeeds; a failed query or any exception is
            ' ignored, so setup carries on to the MRD step.
            If Not RENVATECGeneric_ListAll(blnUseODBCDBConnect, strSQL, "tbSalesMain", ds, strError, True) Then
            Else
                FixSchema(posEngine, blnUseODBCDBConnect, ds)
            End If
        Catch ex As Exception

        End Try


        '30/03/2016 - Dont always want MRD DB installed
        If Not LiveLinkConfiguration.MRDConnectionString_KeyExists Then
            ' Returning here skips MRD setup entirely when the key is absent from configuration.
            Exit Sub
        End If

        'Setup MRD
        Select Case CheckDatabase(False, "", "MRD")
            ' MRD is checked with ODBC off, an empty engine and the MRD name, and follows the same
            ' 0/1/2 handling as the POS database, but logs no message after its tables are set up.
            Case 0
                SetupTablesForMRD()
            Case 1
                LogStatus("Error", "SQL Server is not running or installed")
            Case 2
                'Create Database
                If CreateDatabase(False, "", "MRD") Then
                    LogStatus("Setup", "MRD database created")
                    Thread.Sleep(15000)
                    SetupTablesForMRD()
                Else
                    LogStatus("Error", "Unable to create the ObleTia database")
                End If

        End Select

    End Sub

#End Region

#Region "Setup SignalR"

    ''' <summary>
    ''' Changes the global ServicePointManager protocol only when the configured name parses,
    ''' ignoring case, to a SecurityProtocolType value; for example "tls12" becomes Tls12. A
    ''' missing, empty or unrecognised value leaves the current setting as it is. Because the
    ''' setting is process-wide, it applies to every later web request, including the web-service
    ''' calls below.
    ''' </summary>
    Public Sub InitialiseServicePointManagerSecurityProtocol() Implements Brinofen.LiveLink.Interface.ILiveLinkCore.InitialiseServicePointManagerSecurityProtocol

        Dim securityProtocol As SecurityProtocolType

        If LiveLinkConfiguration.SecurityProtocol_KeyExists AndAlso Not String.IsNullOrEmpty(LiveLinkConfiguration.SecurityProtocol) AndAlso [Enum].TryParse(Of SecurityProtocolType)(LiveLinkConfiguration.SecurityProtocol, True, securityProtocol) Then
            ServicePointManager.SecurityProtocol = securityProtocol
        End If

    End Sub

    ''' <summary>
    ''' Does nothing without the SignalRUrl key. Otherwise it starts the worker that drains
    ''' _signalRBackgroundWorkQueue, then queues the optional trace level and stop timeout ahead of
    ''' InitialiseConnection, so the handler is configured before its connection is built.
    ''' SetSignalRProxy, SignalRStart, SignalRStop and SetSignalRLease only add to the same queue,
    ''' so they take effect when this worker reaches them.
    ''' </summary>
    Public Sub InitialiseSignalR(getLease As Action) Implements Brinofen.LiveLink.Interface.ILiveLinkCore.InitialiseSignalR

        If LiveLinkConfiguration.SignalRUrl_KeyExists Then

            ' The handler is attached before RunWorkerAsync so that the DoWork run executes the
            ' queue loop on a background thread instead of the caller's.
            AddHandler _signalRBackgroundWorker.DoWork, Sub() ProcessSignalRBackgroundWorkQueue()

            _signalRBackgroundWorker.RunWorkerAsync()

            Dim traceLevel As TraceLevels
            ' A trace level that doesn't parse is skipped, which leaves the handler's own default
            ' in place.
            If LiveLinkConfiguration.SignalRTraceLevel_KeyExists AndAlso [Enum].TryParse(Of TraceLevels)(LiveLinkConfiguration.SignalRTraceLevel, True, traceLevel) Then
                _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.SetTraceLevel(traceLevel)))
            End If

            ' A value of zero or less leaves the handler's stop timeout unchanged; for example, 30
            ' becomes a 30-second TimeSpan passed to the handler.
            If LiveLinkConfiguration.SignalRStopTimeoutSeconds_KeyExists AndAlso LiveLinkConfiguration.SignalRStopTimeoutSeconds > 0 Then
                Dim timeout = TimeSpan.FromSeconds(LiveLinkConfiguration.SignalRStopTimeoutSeconds)
                _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.SetStopTimeout(timeout)))
            End If

            'add the InitaliseConnection immediately after setting the Trace level and Stop Timeout
            _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.InitialiseConnection(getLease)))

        End If

    End Sub

    ''' <summary>
    ''' Queued rather than applied directly, so the proxy is set on the worker thread after any
    ''' commands queued earlier, such as InitialiseConnection.
    ''' </summary>
    Public Sub SetSignalRProxy(myProxy As IWebProxy) Implements Brinofen.LiveLink.Interface.ILiveLinkCore.SetSignalRProxy

        _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.SetProxy(myProxy)))

    End Sub

    ''' <summary>
    ''' Only queues the start; the connection starts when the background worker reaches this item.
    ''' </summary>
    Public Sub SignalRStart() Implements Brinofen.LiveLink.Interface.ILiveLinkCore.SignalRStart

        _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.Start()))

    End Sub

    ''' <summary>
    ''' Queued like Start, so a stop requested right after a start runs after it rather than racing
    ''' it.
    ''' </summary>
    Public Sub SignalRStop() Implements Brinofen.LiveLink.Interface.ILiveLinkCore.SignalRStop

        _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.Stop()))

    End Sub

    Public Sub SetSignalRLease(sessionKey As String) Implements Brinofen.LiveLink.Interface.ILiveLinkCore.SetSignalRLease

        ' Lease updates are dropped while 20 or more items are waiting, so a stalled worker can't
        ' pile up unbounded lease refreshes; other commands are queued without this limit.
        If _signalRBackgroundWorkQueue.Count < 20 Then
            _signalRBackgroundWorkQueue.Add(New Action(Sub() _signalRCommandHandler.SetLease(sessionKey)))
        End If

    End Sub

#End Region

#Region "Setup LiveLinkHub & SignalR"
    ''' <summary>
    ''' Un registered LiveLink instances can't directly connect to SignalR, 
    ''' but they can connect to our central LiveLinkHub instance in the 
    ''' Brinofen.LiveLink.Core.SignalR project. This handles their command requests 
    ''' and sends the appropriate commands to the registered 
    ''' LiveLink instances to handle the actions on their behalf
    ''' </summary>
    Public Sub InitialiseSignalRHub(getLease As Action) Implements Brinofen.LiveLink.Interface.ILiveLinkCore.InitialiseSignalRHub

        ' The event wiring and the hub host are skipped together when the LiveLinkSignalRUrl key
        ' is absent.
        If LiveLinkConfiguration.LiveLinkSignalRUrl_KeyExists Then
            'Adding the event handlers for ClientConnected & ValidateTimeBanditUser to LiveLinkHub.
            ' ClientConnected is an Action raised when a client connects to LiveLinkHub.
            ' ValidateTimeBanditUser is an Action for validating a TimeBandit user trying to clock in/out in POSFeeder.

            'This event triggers the business logic  to register on LiveLinkHub so that it knows how to communicate back to itself. 
            AddHandler LiveLinkHub.ClientConnected, AddressOf LiveLinkHub_ClientConnected

            AddHandler LiveLinkHub.ValidateTimeBanditUser, AddressOf LiveLinkHub_ValidateTimeBanditUser

            ' Each RefreshLease raised by a client connection calls the caller's getLease
            ' delegate, which carries a hub connection through to a lease refresh.
            AddHandler RefreshLease, Sub() getLease()

            Try
                ' WebApp.Start hosts the OWIN app at the configured URL, and the returned host is
                ' kept in _signalR so it stays alive. A start failure, such as a URL that can't be
                ' bound, is only logged, and the handlers attached above stay attached.
                _signalR = WebApp.Start(LiveLinkConfiguration.LiveLinkSignalRUrl)
                RENVATEC.Utilities.MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "LiveLinkHub running successfully activated at: {0}", LiveLinkConfiguration.LiveLinkSignalRUrl)
            Catch ex As Exception
                RENVATEC.Utilities.MxLogger.LogError(MxLogger.LogCategory.LiveLink, ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' 'Fires the SignalREvent (RefreshLeaseEvent) when LiveLinkHub raises 
    ''' the ClientConnected event when a client connects to the Dashboard.
    ''' 
    ''' This will tell the Dashboards to refresh their list of stores/entities
    ''' </summary>
    ''' <param name="connectionId"></param>
    Private Sub LiveLinkHub_ClientConnected(connectionId As String)
        'Log the connectionId
        RENVATEC.Utilities.MxLogger.LogInformation(MxLogger.LogCategory.LiveLink, "Client Connected: {0}", connectionId)

        'Fire the SignalREvent
        RaiseEvent RefreshLease()
    End Sub

    ''' <summary>
    ''' Sends to every client of the local hub through its hub context; when the hub URL isn't
    ''' configured nothing is sent. BroadcastLease is resolved dynamically on the clients, so its
    ''' name must match the client-side handler.
    ''' </summary>
    Public Sub BroadcastLease(livelinkId As String, sessionKey As String) Implements Brinofen.LiveLink.Interface.ILiveLinkCore.BroadcastLease

        ' Broadcast the lease info to all connected clients
        If LiveLinkConfiguration.LiveLinkSignalRUrl_KeyExists Then
            GlobalHost.ConnectionManager.GetHubContext(Of LiveLinkHub)().Clients.All.BroadcastLease(livelinkId, sessionKey)
        End If

    End Sub

    ''' <summary>
    ''' Handles a hub client's shift validation by forwarding it to the web service with this
    ''' instance's _entityID instead of any entity in the request. The response goes back only to
    ''' the requesting connection, together with the original request. Exceptions from the web call
    ''' are not caught here.
    ''' </summary>
    Public Sub LiveLinkHub_ValidateTimeBanditUser(connectionId As String, timeBanditShiftValidation As TimeBanditShiftValidation)


        Dim oWebService As New LiveLinkWebService()

        oWebService.Url = LiveLinkConfiguration.WebService_URL

        ' This proxy comes from ConfigProxy, whereas GetEntityName and Ping apply theirs through
        ' LoadProxy.
        oWebService.Proxy = modLiveLink.ConfigProxy()


        ''Need to use the Entity ID from the Login screen so that the command to the cloud
        'has the correct Entity ID. Furthermore, it will cause a mismatch to not use the
        ' EntityID in both the signalR string and ValidateTimeBandit command.
        Dim apiResponse As eRetailer.LiveLinkResponse = oWebService.ValidateTimeBandit(timeBanditShiftValidation.UniqueId, _
                                                                             timeBanditShiftValidation.SessionKey, _
                                                                             _entityID, _
                                                                             LiveLinkConfiguration.POSType, _
                                                                             timeBanditShiftValidation.User.UserId, _
                                                                             CType(timeBanditShiftValidation.PunchType, eRetailer.SimpleTimePunchType), _
                                                                             timeBanditShiftValidation.ClockTime, _
                                                                             timeBanditShiftValidation.JobId, _
                                                                             timeBanditShiftValidation.BreakLength, _
                                                                             timeBanditShiftValidation.LabourDay)


        ' Client(connectionId) targets only the caller; TimeBanditValidationCallback is resolved
        ' dynamically on that client.
        GlobalHost.ConnectionManager.GetHubContext(Of LiveLinkHub)().Clients.Client(connectionId).TimeBanditValidationCallback(apiResponse, timeBanditShiftValidation)


    End Sub

#End Region

#Region "Activation/Validation More LiveLink Class Hub specific"

    ''' <summary>
    ''' Parses the payload and stores it as a new POS command with no id, the parsed apply date and
    ''' the current time. When DaysBeforeObsolete is non-zero, it then prunes older records of the
    ''' same type. Returns False on a parse failure or any exception, and True otherwise.
    ''' </summary>
    Private Function HandleDORLEZACommandData(request As String, messageID As Integer) As Boolean
        Dim blnSuccess As Boolean = True
        Try
            Dim dorlezaData As Brinofen.BusinessObjects.DORLEZA.LiveLinkPOSCommandData = Brinofen.BusinessObjects.DORLEZA.LiveLinkPOSCommandData.Parse(request)

            If dorlezaData Is Nothing Then
                LogEvent(EventLogEntryType.Error, "Failed to parse DORLEZA command data:[{0}]", request)
                Return False
            End If

            ' CDate throws for an ApplyDate it can't convert, and the Catch below turns that into
            ' a False result.
            Dim newLiveLinkPOSCommandData As Brinofen.BusinessObjects.LiveLink.POSCommandData = New Brinofen.BusinessObjects.LiveLink.POSCommandData(New Nullable(Of Integer), dorlezaData.Type, dorlezaData.Options, dorlezaData.CData, dorlezaData.FilePath, CDate(dorlezaData.ApplyDate), Date.Now)

            POSCommandService.InsertData(newLiveLinkPOSCommandData)
            ' A zero setting turns pruning off; any other value is passed as the age in days,
            ' limited to this command's type.
            If LiveLinkConfiguration.DaysBeforeObsolete <> 0 Then
                POSCommandService.DeleteObsoleteData(LiveLinkConfiguration.DaysBeforeObsolete, dorlezaData.Type)
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred handling DORLEZA command data:[{0}]. Exception: {1}", request, ex.ToString)
            blnSuccess = False
        End Try
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Unlike HandleDORLEZACommandData, nothing is stored: the parsed command is sent at once to
    ''' the configured DMC server port, tagged as an Online source and carrying the caller's
    ''' messageID. Returns False on a parse failure or any exception.
    ''' </summary>
    Private Function HandleDORLEZACommand(request As String, messageID As Integer) As Boolean
        Dim blnSuccess As Boolean = True
        Try
            Dim dorlezaCommand As Brinofen.BusinessObjects.DORLEZA.LiveLinkPOSCommand = Brinofen.BusinessObjects.DORLEZA.LiveLinkPOSCommand.Parse(request)

            If dorlezaCommand Is Nothing Then
                LogEvent(EventLogEntryType.Error, "Failed to parse DORLEZA command:[{0}]", request)
                Return False
            End If

            Dim mySender As POSControlMessage = New POSControlMessage(LiveLinkConfiguration.DorlezaDMCServerPort, dorlezaCommand.CommandType, Brinofen.BusinessObjects.DORLEZA.MxCommandSource.Online, messageID, dorlezaCommand.MxParameterCollection)

            If mySender Is Nothing Then
                LogEvent(EventLogEntryType.Error, "DORLEZA Message not initialised")
                Return False
            End If

            ' Any exception raised while sending is caught below and reported as a False result.
            mySender.SendMessage()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred handling DORLEZA command:[{0}]. Exception: {1}", request, ex.ToString)
            blnSuccess = False
        End Try
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Looks up a store's entity name, refreshing the lease first. It returns an empty string when
    ''' no session key is held, the response isn't Success, the EntityStore table has no rows, or
    ''' the call throws; a DBNull name also becomes an empty string through EvalNull.
    ''' </summary>
    Private Function GetEntityName(EntityID As String) As String

        Dim oWebService As New LiveLinkWebService()

        Dim oResult As String = String.Empty

        Dim oResponse As eRetailer.LiveLinkResponse

        oWebService.Url = LiveLinkConfiguration.WebService_URL

        LoadProxy(oWebService)

        GetLease(True)

        ' _sessionKey is read after GetLease(True), so the lease just obtained is the one used.
        If _sessionKey <> String.Empty Then
            Try
                ' CInt throws on a non-numeric EntityID; like any web-service failure, that falls
                ' into the empty Catch and yields an empty name.
                oResponse = oWebService.GetStore(_liveLinkID, _sessionKey, CInt(EntityID))
                If oResponse.ResponseCode = eRetailer.LiveLinkResponseCode.Success Then
                    If oResponse.ResponseData.Tables("EntityStore").Rows.Count > 0 Then
                        oResult = modLiveLink.EvalNull(oResponse.ResponseData.Tables("EntityStore").Rows(0)("Entity"), "")
                    End If
                End If
            Catch
            End Try
        End If

        Return oResult

    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a SQL string literal; for example,
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function EncodeSQL(StringToFix As String) As String

        Return StringToFix.Replace("'", "''")

    End Function

    ''' <summary>
    ''' Pings the web service with a 10-second timeout and raises PingStatusEvent with the outcome,
    ''' carrying the exception message on failure; on success it also calls
    ''' SuccessfulCommunications. The ping timer is paused while the call runs, and Finally resumes
    ''' it even after a failure.
    ''' </summary>
    Private Function Ping() As Boolean

        Try
            _timerPing.Enabled = False

            Dim oWebService As New LiveLinkWebService()

            oWebService.Url = LiveLinkConfiguration.WebService_URL

            LoadProxy(oWebService)

            oWebService.Timeout = 10000

            oWebService.Ping()

            RaiseEvent PingStatusEvent(Me, New PingEventArgs(True))

            SuccessfulCommunications()

        Catch ex As Exception
            RaiseEvent PingStatusEvent(Me, New PingEventArgs(False, ex.Message))
        Finally
            _timerPing.Enabled = True
        End Try
    End Function


    ''' <summary>
    ''' Activates this instance for _argumentStoreNumber in four stages: ensure an id, choose a
    ''' session key, resolve the store number to exactly one entity, then request activation for it.
    ''' Every failure logs and returns without throwing. EntityID is written before the activation
    ''' call, so it keeps the new value even if activation then fails.
    ''' </summary>
    Friend Sub AutoActivateLiveLink()
        If LiveLinkConfiguration.AutoActivationEnabled = False Then
            Exit Sub
        End If

        Try
            ''Stage 1: Check and setup variables
            If String.IsNullOrEmpty(_argumentStoreNumber) Then
                ' Without a store number there is nothing to resolve, so activation stops
                ' silently.
                Exit Sub
            End If
            If String.IsNullOrEmpty(_liveLinkID) Then
                ' An id is created on demand because both web-service calls below send it.
                SetLiveLinkID()
            End If

            LogStatus("Info", String.Format("Attempting to auto-activate LiveLink for Store #{0}", _argumentStoreNumber))

            ''Stage 2: Establish the sessionKey to use
            GetLease(False)
            Dim validationSessionKey As String = String.Empty
            'Try and see if we have a conditional lease first
            If HasConditionalLease() Then
                ' A conditional lease is preferred over the normal one; if neither is available,
                ' activation stops before any web call is made.
                validationSessionKey = _conditionalSessionKey
            ElseIf Is_OK_To_Send() Then
                validationSessionKey = _sessionKey
            Else
                LogEvent(EventLogEntryType.Warning, "Auto-Activation: Failed to get lease for Auto-Activation of LiveLink")
                LogStatus("Error", "Activation failed. Lease error")
                Exit Sub
            End If

            ''Stage 3: Need to get a list of Entity and find the EntityID that matches the Store #
            Dim oWebService As New LiveLinkWebService()
            Dim latestValidateStoreNumberResponse As eRetailer.LiveLinkResponse = Nothing
            Dim latestAutoActivateStoreResponse As eRetailer.LiveLinkResponse = Nothing
            Dim simpleEntities As SimpleEntityList = Nothing

            oWebService.Url = LiveLinkConfiguration.WebService_URL

            oWebService.Proxy = modLiveLink.ConfigProxy()

            ' Success carries the entity list in compressed form; every other code logs and exits.
            ' BackOff and Offline write only to the event log, not to the status line.
            latestValidateStoreNumberResponse = oWebService.ValidateStoreNumber(_liveLinkID, validationSessionKey, _argumentStoreNumber)

            Select Case latestValidateStoreNumberResponse.ResponseCode
                Case eRetailer.LiveLinkResponseCode.Success
                    simpleEntities = SimpleEntityList.Deserialise(latestValidateStoreNumberResponse.ResponseCompressedData)
                Case eRetailer.LiveLinkResponseCode.InvalidConfiguration
                    If String.IsNullOrEmpty(latestValidateStoreNumberResponse.ResponseString) Then
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Invalid configuration response when requesting Entity for StoreNumber:[{0}]", _argumentStoreNumber)
                        LogStatus("Error", "Activation failed. Invalid Configuration")
                    Else
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Invalid configuration response when requesting Entity for StoreNumber:[{0}]. Error: {1}", _argumentStoreNumber, latestValidateStoreNumberResponse.ResponseString)
                        LogStatus("Error", String.Format("Activation failed. {0}", latestValidateStoreNumberResponse.ResponseString))
                    End If
                    Exit Sub
                Case eRetailer.LiveLinkResponseCode.BackOff
                    LogEvent(EventLogEntryType.Error, "Auto-Activation: BackOff response returned when requesting Entity for StoreNumber:[{0}]", _argumentStoreNumber)
                    Exit Sub
                Case eRetailer.LiveLinkResponseCode.Offline
                    LogEvent(EventLogEntryType.Error, "Auto-Activation: Offline response returned when requesting Entity for StoreNumber:[{0}]", _argumentStoreNumber)
                    Exit Sub
                Case Else
                    If String.IsNullOrEmpty(latestValidateStoreNumberResponse.ResponseString) Then
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Unhandled response:[{0}] for requesting Entity for StoreNumber:[{1}]", latestValidateStoreNumberResponse.ResponseCode, _argumentStoreNumber)
                        LogStatus("Error", String.Format("Activation failed. Unhandled response: {0}", latestValidateStoreNumberResponse.ResponseCode))
                    Else
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Unhandled response:[{0}] for requesting Entity for StoreNumber:[{1}]. Error: {2}", latestValidateStoreNumberResponse.ResponseCode, _argumentStoreNumber, latestValidateStoreNumberResponse.ResponseString)
                        LogStatus("Error", String.Format("Activation failed. {0}", latestValidateStoreNumberResponse.ResponseString))
                    End If
                    Exit Sub
            End Select

            'Check the list that's returned to see that 1 and only 1 entity is returned.
            If simpleEntities Is Nothing OrElse simpleEntities.Count <= 0 Then
                ' A missing list, no entities, or more than one match all abort; for example, a
                ' store number shared by two entities counts as ambiguous instead of picking the
                ' first.
                LogEvent(EventLogEntryType.Error, "Auto-Activation: No entities returned for StoreNumber:[{0}]. Activation failed!", _argumentStoreNumber)
                LogStatus("Error", String.Format("Activation failed. No entities for Store #{0}", _argumentStoreNumber))
                Exit Sub
            ElseIf simpleEntities.Count > 1 Then
                LogEvent(EventLogEntryType.Error, "Auto-Activation: Ambiguous StoreNumber:[{0}]. More than one entity returned (total of {1}). Activation failed!", _argumentStoreNumber, simpleEntities.Count)
                LogStatus("Error", String.Format("Activation failed. Ambiguous Store #{0}", _argumentStoreNumber))
                Exit Sub
            End If

            'Check to see if the EntityID needs to be updated
            Dim currentEntity As Long = EntityID
            ' A saved EntityID of 0 or less counts as unset, so replacing it logs nothing. For
            ' example, saved 0 and returned 42 changes silently, while saved 17 and returned 42
            ' logs a warning first; either way EntityID is overwritten.
            Dim newEntity As Long = simpleEntities(0).EntityID
            'Only change the EntityID to the new EntityID if it is different to the current one
            If currentEntity > 0 AndAlso currentEntity <> newEntity Then
                LogEvent(EventLogEntryType.Warning, "Auto-Activation: Saved EntityID ({0}) is being changed to new EntityID ({1}) for Store #{2}", currentEntity, newEntity, _argumentStoreNumber)
                LogStatus("Warning", "EntityID for LiveLink activation has changed")
            End If
            'Now, update the EntityID to the new EntityID
            EntityID = newEntity


            ''Stage 4: Need to request the Activation with the EntityID
            latestAutoActivateStoreResponse = oWebService.AutoActivateStore(_liveLinkID, validationSessionKey, EntityID)
            ' Only Success reports activation on the status line, with an empty category; the
            ' other codes are handled the same way as in the store-number stage.
            Select Case latestAutoActivateStoreResponse.ResponseCode
                Case eRetailer.LiveLinkResponseCode.Success
                    LogEvent(EventLogEntryType.Information, "Auto-Activation: Successfully activated StoreNumber:[{0}] for EntityID:[{1}]", _argumentStoreNumber, EntityID)
                    LogStatus("", String.Format("Activation succeeded for Store #{0}", _argumentStoreNumber))
                Case eRetailer.LiveLinkResponseCode.InvalidConfiguration
                    If String.IsNullOrEmpty(latestAutoActivateStoreResponse.ResponseString) Then
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Invalid configuration response when requesting activation of StoreNumber:[{0}], EntityID:[{1}]", _argumentStoreNumber, EntityID)
                        LogStatus("Error", "Activation failed. Invalid Configuration")
                    Else
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Invalid configuration response when requesting activation of StoreNumber:[{0}], EntityID:[{1}]. Error: {2}", _argumentStoreNumber, EntityID, latestAutoActivateStoreResponse.ResponseString)
                        LogStatus("Error", String.Format("Activation failed. {0}", latestAutoActivateStoreResponse.ResponseString))
                    End If
                    Exit Sub
                Case eRetailer.LiveLinkResponseCode.BackOff
                    LogEvent(EventLogEntryType.Error, "Auto-Activation: Backoff response when requesting activation of StoreNumber:[{0}], EntityID:[{1}]", _argumentStoreNumber, EntityID)
                    Exit Sub
                Case eRetailer.LiveLinkResponseCode.Offline
                    LogEvent(EventLogEntryType.Error, "Auto-Activation: Offline response when requesting activation of StoreNumber:[{0}], EntityID:[{1}]", _argumentStoreNumber, EntityID)
                    Exit Sub
                Case Else
                    If String.IsNullOrEmpty(latestAutoActivateStoreResponse.ResponseString) Then
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Unhandled response:[{0}] when requesting activation of StoreNumber:[{1}], EntityID:[{2}]", latestAutoActivateStoreResponse.ResponseCode, _argumentStoreNumber, EntityID)
                        LogStatus("Error", String.Format("Activation failed. Unhandled response: {0}", latestAutoActivateStoreResponse.ResponseCode))
                    Else
                        LogEvent(EventLogEntryType.Error, "Auto-Activation: Unhandled response:[{0}] when requesting activation of StoreNumber:[{1}], EntityID:[{2}]. Error: {3}", latestAutoActivateStoreResponse.ResponseCode, _argumentStoreNumber, EntityID, latestAutoActivateStoreResponse.ResponseString)
                        LogStatus("Error", String.Format("Activation failed. {0}", latestAutoActivateStoreResponse.ResponseString))
                    End If
            End Select

        Catch ex As Exception
            ' Any exception, including one from deserialising the entity list, ends activation
            ' with both an event-log entry and a status message.
            LogEvent(EventLogEntryType.Error, "Exception occurred auto-activating LiveLink. Exception: {0}", ex.ToString)
            LogStatus("Error", String.Format("Activation failed. Exception: {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
