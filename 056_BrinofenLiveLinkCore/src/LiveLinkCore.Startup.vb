' Runs the LiveLink core's start-up and lifecycle. The constructor stores the status and log
' callbacks, parses the command line, and creates the timers, the POS composite and an optional
' SignalR handler. DelayedInitialiseAutoStart arms a 60-second timer. Its handler calls
' Initialise, which reads configuration, builds the import list, prepares the database and
' SignalR, and then hands over to Start. Start locks processing, starts the main timer, takes a
' lease and starts each enabled import; Stop undoes the import, POS and SignalR steps. LiveLinkID,
' EntityID and EntityName are loaded on first read and cached, while the process date is read from
' and written to tbStoreInfo using the cached entity ID.
Imports System.Timers
Imports System.Net
Imports System.Globalization
Imports System.Threading
Imports System.IO
Imports System.Windows.Forms
Imports Brinofen.POS.Common.Composite
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Interfaces
Imports Brinofen.POS.Common.BusinessObjects
Imports RENVATEC.Utilities
Imports System.Text
Imports Brinofen.LiveLink.Interface
Imports System.ComponentModel
Imports Brinofen.POS.Compris
Imports Brinofen.Services.LiveLink
Imports Brinofen.Configuration
Imports System.Collections.Concurrent

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region "Constructor/Destructor"

    ''' <summary>
    ''' LogStatus must be assigned before InitialiseLocalVariables runs, because that method passes
    ''' LogStatus to the SignalRCommandHandler it may create.
    ''' </summary>
    Public Sub New(ByVal commandLineArgs() As String, ByVal commandLine As String, appConfigFile As String, statusController As StatusController, logController As LogController)
        SetStatus = statusController
        LogStatus = logController
        _appConfigFile = appConfigFile
        ' Parse command line 
        ParseCommandLine(commandLineArgs, commandLine)
        InitialiseLocalVariables()

        ' _timerPoll is created inside InitialiseLocalVariables, so this keeps that timer
        ' reachable at least until the constructor ends.
        GC.KeepAlive(_timerPoll)

    End Sub

#End Region

    Public Event ProcessDateChangedEvent As ILiveLinkCore.ProcessDateChangedEventEventHandler Implements ILiveLinkCore.ProcessDateChangedEvent
    Public Event AccessEvent As ILiveLinkCore.AccessEventEventHandler Implements ILiveLinkCore.AccessEvent
    Public Event FlowChangedEvent As ILiveLinkCore.FlowChangedEventEventHandler Implements ILiveLinkCore.FlowChangedEvent

    Private _isRunning As Boolean = False
    Private _initialised As Boolean = False
    Private _formAutoShowComplete As Boolean = False

    ''' <summary>
    ''' Fires 60 seconds after it is enabled and is handled by TimerDelayedInitialise through
    ''' Handles. DelayedInitialiseAutoStart enables it, and the retry path in that handler enables
    ''' it again.
    ''' </summary>
    Friend WithEvents _timerDelayedInitialise As System.Timers.Timer = New System.Timers.Timer(60000)

    Public ReadOnly Property Initialised As Boolean Implements ILiveLinkCore.Initialised
        Get
            Return _initialised
        End Get
    End Property

    Public ReadOnly Property ImportConfigurationList As Dictionary(Of LiveLinkImportType, ILiveLinkImportConfiguration) Implements ILiveLinkCore.ImportConfigurationList
        Get
            Return _importConfigurationList
        End Get
    End Property

    ''' <summary>
    ''' An import type that is not in the list reads as disabled instead of raising
    ''' KeyNotFoundException.
    ''' </summary>
    Public ReadOnly Property ImportEnabled(ByVal importType As LiveLinkImportType) As Boolean Implements ILiveLinkCore.ImportEnabled
        Get
            If _importConfigurationList.ContainsKey(importType) Then
                Return _importConfigurationList(importType).Enabled
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Writes GatewayEnabled while ImportEnabled reads Enabled, so how the flag changes Enabled is
    ''' up to the import configuration. Types that are not in the list are ignored.
    ''' </summary>
    Public Sub ToggleImportEnabled(ByVal importType As LiveLinkImportType, ByVal enabled As Boolean) Implements ILiveLinkCore.ToggleImportEnabled
        If _importConfigurationList.ContainsKey(importType) Then
            _importConfigurationList(importType).GatewayEnabled = enabled
        End If
    End Sub

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return _isRunning
        End Get
    End Property

    Public Property FlowInterval As Integer Implements ILiveLinkCore.FlowInterval
        Get
            Return _flowInterval
        End Get
        Set(ByVal value As Integer)
            _flowInterval = value
        End Set
    End Property

    Public Property AwakeInterval As Integer Implements ILiveLinkCore.AwakeInterval
        Get
            Return _awakeInterval
        End Get
        Set(ByVal value As Integer)
            _awakeInterval = value
        End Set
    End Property

    Public ReadOnly Property Proxy As IWebProxy Implements ILiveLinkCore.Proxy
        Get
            ' The stored password is decrypted with ClientCode and SecurityCode. Any failure while
            ' reading settings, decrypting or building the proxy is logged as a warning and
            ' returns Nothing, so callers get no proxy instead of an exception.
            Try
                Dim proxyAddress As String = LiveLinkConfiguration.WebService_Proxy
                Dim proxyAuthentication As String = LiveLinkConfiguration.WebService_Proxy_Auth
                Dim proxyUser As String = LiveLinkConfiguration.WebService_Proxy_User
                Dim proxyPassword As String = RENVATECSecurity.DecryptStringV2(LiveLinkConfiguration.WebService_Proxy_Password, LiveLinkConfiguration.ClientCode, LiveLinkConfiguration.SecurityCode)
                Dim proxyDomain As String = LiveLinkConfiguration.WebService_Proxy_Domain
                Dim webServiceUrl As String = LiveLinkConfiguration.WebService_URL
                Return HttpDownload.Proxy(proxyAddress, proxyAuthentication, proxyUser, proxyPassword, proxyDomain, webServiceUrl)
            Catch ex As Exception
                LogEvent("Proxy error" & vbCrLf & "Exception: " & ex.Message, EventLogEntryType.Warning)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The first read computes the machine-based ID through SetLiveLinkID, and later reads return
    ''' the cached value.
    ''' </summary>
    Public ReadOnly Property LiveLinkID As String Implements ILiveLinkCore.LiveLinkID
        Get
            SetLiveLinkID()
            Return _liveLinkID
        End Get
    End Property

    Public ReadOnly Property SessionKey As String Implements ILiveLinkCore.SessionKey
        Get
            Return _sessionKey
        End Get
    End Property

    Public ReadOnly Property StoreList As List(Of EntityListItem) Implements ILiveLinkCore.StoreList
        Get
            Return GetStoreList()
        End Get
    End Property

    ''' <summary>
    ''' The getter reloads whenever the cached value is zero or negative, so a lookup that keeps
    ''' returning such a value is repeated on every read. The setter caches the value only when
    ''' SaveEntityId reports success, and CInt throws OverflowException for values outside the Int32
    ''' range.
    ''' </summary>
    Public Property EntityID As Long Implements ILiveLinkCore.EntityID
        Get
            If _entityID <= 0 Then
                _entityID = GetEntityId()
            End If
            Return _entityID
        End Get
        Set(ByVal value As Long)
            ' Activation stores the entity where GetEntityId reads it.
            If SaveEntityId(CInt(value)) Then _entityID = value
        End Set
    End Property

    ''' <summary>
    ''' Reads EntityID through the property, which may trigger the entity lookup first. An empty
    ''' name is not cached, so the lookup is repeated on the next read.
    ''' </summary>
    Public ReadOnly Property EntityName As String Implements ILiveLinkCore.EntityName
        Get
            If String.IsNullOrEmpty(_entityName) Then
                _entityName = GetEntityName(CStr(EntityID))
            End If
            Return _entityName
        End Get
    End Property

    ''' <summary>
    ''' Nothing is cached, so every read queries the database. The setter raises
    ''' ProcessDateChangedEvent even when the write fails, because SetLastProcessDate only logs a
    ''' failure.
    ''' </summary>
    Public Property ProcessDate As Date Implements ILiveLinkCore.ProcessDate
        Get
            Return GetLastProcessDate()
        End Get
        Set(ByVal value As Date)
            SetLastProcessDate(value)
            RaiseEvent ProcessDateChangedEvent(Me, New ProcessDateEventArgs(value))
        End Set
    End Property

    Public ReadOnly Property LastTimerPollRestart As Date
        Get
            Return _lastTimerPollRestart
        End Get
    End Property

    Public ReadOnly Property LastTimerPollElapsed As Date
        Get
            Return _lastTimerPollElapsed
        End Get
    End Property

    Public ReadOnly Property TimerPollIsEnabled As Boolean
        Get
            Return _timerPoll.Enabled
        End Get
    End Property

    Public ReadOnly Property IsLocked As Boolean
        Get
            Return _processing.Locked
        End Get
    End Property

    ''' <summary>
    ''' Gives one diagnostic line with the lock state, the timer state and the last elapsed and
    ''' restart times, each formatted with the current culture.
    ''' </summary>
    Public ReadOnly Property PollTimerStatusMessage As String
        Get
            Return String.Format("Livelink is locked: {0}, Timer is enabled : {1}, Last Elapsed : {2}, Last Restart : {3}", IsLocked, TimerPollIsEnabled, LastTimerPollElapsed, LastTimerPollRestart)
        End Get
    End Property

    ''' <summary>
    ''' Stamps the current local time. The POS composite calls this through
    ''' ResetTimerPollElapsedHandler, and the value is reported in PollTimerStatusMessage.
    ''' </summary>
    Public Sub ResetLastTimerPollElapsed()
        Try
            _lastTimerPollElapsed = Date.Now
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred when resetting LastTimerPollElapsed. Exception: {0}", ex)
        End Try
    End Sub

    ''' <summary>
    ''' GetUniqueMachineId(False) is called only while the cached ID is empty. ResetLiveLinkID
    ''' clears the cache to force a new computation.
    ''' </summary>
    Private Sub SetLiveLinkID()
        If String.IsNullOrEmpty(_liveLinkID) Then
            _liveLinkID = GetUniqueMachineId(False)
        End If
    End Sub

    Private Sub ResetLiveLinkID()
        _liveLinkID = String.Empty
        SetLiveLinkID()
    End Sub

    ''' <summary>
    ''' Uses the _entityID field, not the EntityID property, so no entity lookup happens here. The
    ''' query runs with whatever value is cached at that moment.
    ''' </summary>
    Private Function GetLastProcessDate() As Date
        Dim sql As New StringBuilder(256)
        Dim storeInfo As DataSet = Nothing
        Dim errorMessage As String = String.Empty

        sql.AppendLine("SELECT LastDate FROM tbStoreInfo ")
        sql.AppendFormat("WHERE StoreID={0} ", _entityID)

        ' A failed query, a missing result or zero rows all give Date.MinValue. Otherwise the
        ' first row's LastDate is converted, with Date.MinValue as the fallback handed to
        ' DateTimeValue.
        If Not RENVATECGeneric_ListAll(sql.ToString(), "tbStoreInfo", storeInfo, errorMessage) Then
            LogEvent(EventLogEntryType.Warning, "iPOS failed to get the last query date from tbStoreInfo. SQL Error: {0}", errorMessage)
            Return Date.MinValue
        ElseIf storeInfo Is Nothing OrElse storeInfo.Tables("tbStoreInfo").Rows.Count <= 0 Then
            LogEvent(EventLogEntryType.Warning, "iPOS SQL query to get last query date returned nothing")
            Return Date.MinValue
        Else
            Return MxDataUtility.DateTimeValue(storeInfo.Tables("tbStoreInfo").Rows(0)("LastDate"), Date.MinValue)
        End If
    End Function

    ''' <summary>
    ''' Only the date part is written, formatted as yyyy-MM-dd, so a value of 17:45 on some day is
    ''' stored as that day. A failed update is logged, not thrown.
    ''' </summary>
    Public Sub SetLastProcessDate(ByVal queryDate As Date)
        Dim sql As New StringBuilder(256)
        Dim errorMessage As String = String.Empty

        sql.AppendLine("UPDATE tbStoreInfo ")
        sql.AppendFormat("SET LastDate='{0}' ", queryDate.ToString("yyyy-MM-dd"))
        sql.AppendFormat("WHERE StoreID={0} ", _entityID)

        If Not RENVATECGeneric_Execute(sql.ToString(), errorMessage) Then
            LogEvent(EventLogEntryType.Warning, "iPOS failed to set the last query date in tbStoreInfo. SQL Error: {0}", errorMessage)
        End If
    End Sub

    ''' <summary>
    ''' args(0) is the executable, so an array with fewer than two elements holds no options. Each
    ''' non-empty argument must begin with a two-character option that, lower-cased, equals the
    ''' class name of StoreNumber. Parsing stops at the first bad argument and keeps the values
    ''' already read.
    ''' </summary>
    Private Sub ParseCommandLine(ByVal args() As String, ByVal commandLine As String)
        Try
            If args Is Nothing OrElse args.Length <= 1 Then
                Exit Sub
            End If

            Dim isFirstArgument As Boolean = True
            For Each argument As String In args
                If isFirstArgument Then
                    ' The first argument is the executable
                    isFirstArgument = False
                ElseIf Not String.IsNullOrEmpty(argument) Then
                    If argument.Length < 2 Then
                        LogEvent(EventLogEntryType.Error, "Invalid command line: {0}{1}{1}Usage: {2}{1}", commandLine, vbCrLf, _commandLineUsage)
                        Exit Sub
                    End If

                    Dim argumentOption As String = argument.Substring(0, 2)
                    If String.IsNullOrEmpty(argumentOption) Then
                        LogEvent(EventLogEntryType.Error, "Invalid command line: {0}{1}{1}Usage: {2}{1}", commandLine, vbCrLf, _commandLineUsage)
                        Exit Sub
                    End If

                    If argumentOption.ToLower() = EnumUtils(Of CommandLineArguments).GetClassName(CommandLineArguments.StoreNumber) Then
                        _argumentStoreNumber = GetCommandLineArgumentValue(argument, CommandLineArguments.StoreNumber, "")
                    Else
                        LogEvent(EventLogEntryType.Error, "Invalid command line option: {0}{1}{1}Usage: {2}{1}", argumentOption, vbCrLf, _commandLineUsage)
                        Exit Sub
                    End If
                End If
            Next
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred parsing command line: {0}{1}Exception:{2}{1}{1}Usage: {3}{1}", commandLine, vbCrLf, ex.Message, _commandLineUsage)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a colon to StoreNumber's class name and removes every occurrence of that prefix from
    ''' the argument. If the name were xy, the argument xy:42 would give 42. An argument without the
    ''' prefix, or an empty name, returns defaultValue.
    ''' </summary>
    Private Function GetCommandLineArgumentValue(ByVal argumentValue As String, ByVal argumentType As CommandLineArguments, Optional ByVal defaultValue As String = "") As String
        Dim argumentName As String = EnumUtils(Of CommandLineArguments).GetClassName(CommandLineArguments.StoreNumber)
        If String.IsNullOrEmpty(argumentName) Then
            Return defaultValue
        Else
            argumentName &= ":"
            If argumentValue.Contains(argumentName) Then
                Return argumentValue.Replace(argumentName, "")
            Else
                Return defaultValue
            End If
        End If
    End Function

    ''' <summary>
    ''' Must run before Start, which locks _processing, and before TimerPollIsEnabled and IsLocked
    ''' are read, because both dereference objects created here. The lease is marked expired and
    ''' sending is allowed before any lease exists.
    ''' </summary>
    Private Sub InitialiseLocalVariables()
        _timerPoll = New Timers.Timer(_timerPollInterval)
        ' One tick a minute: CommsBackoffCount and CommsBackoffMinutes count minutes.
        _timerCommsBackoff = New Timers.Timer(60000)
        ' GetLease sets the interval from the lease the server grants.
        _timerSessionLease = New Timers.Timer(_timerPollInterval) With {.AutoReset = False}
        ' StartStopPingTimer sets the interval from PingInterval.
        _timerPing = New Timers.Timer(15000)
        ' The lambda ignores the sender and the event arguments and calls Ping on the timer's
        ' thread-pool thread.
        AddHandler _timerPing.Elapsed, Sub() Ping()
        _processing = New LiveLinkCoreSync()
        _leaseExpired = True
        OK_To_Send = True
        CommsBackoffMinutes = 1
        ' The shutdown marker path is fixed beside the application's base directory, whatever the
        ' working directory is.
        LiveLinkShutDownFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LiveLink.shutdown")
        ' The SignalR command handler is built only when a SignalR URL key is configured, so code
        ' that uses _signalRCommandHandler has to allow for it being Nothing.
        If LiveLinkConfiguration.SignalRUrl_KeyExists Then
            _signalRCommandHandler = New SignalRCommandHandler(LiveLinkConfiguration.SignalRUrl, Global.Brinofen.LiveLink.Core.SignalR.Providers.PrintLabelProviderFactory.CreateProvider(), LogStatus)
        End If
        _posCommon = New CompositePOS()
        ' The handlers are attached through the IPosCommon interface, so status changes and
        ' poll-elapsed resets from the POS layer reach this class.
        AddHandler CType(_posCommon, IPosCommon).StatusChangedEvent, AddressOf PosStatusChangedHandler
        AddHandler CType(_posCommon, IPosCommon).ResetTimerPollElapsedEvent, AddressOf ResetTimerPollElapsedHandler
    End Sub

    ''' <summary>
    ''' Returns at once. Initialisation runs about 60 seconds later on a thread-pool thread, through
    ''' TimerDelayedInitialise.
    ''' </summary>
    Public Sub DelayedInitialiseAutoStart() Implements ILiveLinkCore.DelayedInitialiseAutoStart


        LogEvent(EventLogEntryType.Information, "Live Link Starting... Delayed Initialisation")
        _timerDelayedInitialise.Enabled = True

    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on pool threads, so the en-AU culture is set on each
    ''' handler thread before any parsing or formatting. The timer is disabled first so that a slow
    ''' Initialise does not overlap with the next tick.
    ''' </summary>
    Public Sub TimerDelayedInitialise(sender As Object, e As ElapsedEventArgs) Handles _timerDelayedInitialise.Elapsed

        Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-AU", False)

        _timerDelayedInitialise.Enabled = False
        ' A tick that arrives after initialisation has succeeded only logs, so Start is not called
        ' a second time.
        If _initialised Then
            LogEvent("Live Link Already Initialised", EventLogEntryType.Information)
        Else
            Dim initialiseCompleted As Boolean = False
            Try
                Initialise()
                initialiseCompleted = True
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception occurred initialising LiveLink: {0}", ex.ToString)
            Finally
                ' On success the timer stays off and Start runs. If Initialise throws, the timer
                ' is re-enabled, so Initialise is retried every 60 seconds until it succeeds.
                ' After a config migration the timer stays off until the restart.
                If _initialised Then
                    _timerDelayedInitialise.Enabled = False
                    Start()
                ElseIf Not initialiseCompleted Then
                    _timerDelayedInitialise.Enabled = True
                End If
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Returns False without initialising when the base configuration is missing. Exceptions from
    ''' the settings, database, security-protocol and SignalR steps reach the caller. Failures in
    ''' schema installation and the Compris steps are logged, and initialisation carries on.
    ''' </summary>
    Public Function Initialise() As Boolean Implements ILiveLinkCore.Initialise

        If Not ConfigurationHelper.IsBaseConfigured() Then
            ' Migrate the config file and prompt the user to restart.
            Dim configMigrator As New ConfigMigrator(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), _appConfigFile))
            AddHandler configMigrator.MigrationStep, AddressOf LogConfigMigration
            configMigrator.MigrateAppSettings(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "appSettings.config"))
            LogEvent("LiveLink configuration has been migrated to new format. See trace.log  in livelink directory for details.", EventLogEntryType.Information)
            RaiseEvent RestartEvent(Me, New EventArgs())
            ' The migration path leaves the core uninitialised and returns False, so the
            ' delayed-initialise handler neither calls Start nor retries after a migration.
            _initialised = False
            Return False
        End If

        UpdateAppsettings()

        LogEvent(EventLogEntryType.Information, "Initialising LiveLink")
        LiveLinkRestartFrequency = LiveLinkConfiguration.RestartFrequency

        ' Values below 1 are raised to 1, so a configured 0 or -5 becomes 1.
        If LiveLinkConfiguration.AwakeCounterVerbose < 1 Then
            _awakeCounterVerbose = 1
        Else
            _awakeCounterVerbose = LiveLinkConfiguration.AwakeCounterVerbose
        End If

        _awakeInterval = LiveLinkConfiguration.AwakeInterval
        _flowTxInBatch = LiveLinkConfiguration.TransactionsInBatch
        _flowIterations = LiveLinkConfiguration.BatchSize
        _flowMaxRecords = LiveLinkConfiguration.MaxRecords
        _flowInterval = LiveLinkConfiguration.SendIntervalMinutes
        _preSendProcess = LiveLinkConfiguration.PreSendProcess

        ' The list is built only once, so calling Initialise again does not subscribe the event
        ' handlers a second time.
        If Me._importConfigurationList Is Nothing Then
            Me._importConfigurationList = ImportConfigurationFactory.CreateConfiguration()
            For Each import As ILiveLinkImportConfiguration In _importConfigurationList.Values
                AddHandler import.ProcessDateUpdateEvent, AddressOf Import_ProcessDateUpdateEvent
                ' Import status messages are raised again as ImportMessageEvent with the import as
                ' the sender.
                AddHandler import.StatusMessageEvent, Sub(sender, args) RaiseEvent ImportMessageEvent(sender, args)
            Next
            If _importConfigurationList.ContainsKey(LiveLinkImportType.Compris) Then
                ' DirectCast expects the Compris entry to be a ComprisConfiguration. Any other
                ' type throws InvalidCastException out of Initialise.
                AddHandler DirectCast(_importConfigurationList(LiveLinkImportType.Compris), ComprisConfiguration).POSErrorEvent, AddressOf ComprisPOSError
            End If
        End If

        SetLiveLinkID()

        LogEvent(EventLogEntryType.Information, "LiveLink ID [{0}]", _liveLinkID)

        SetupDatabase()

        InitialiseServicePointManagerSecurityProtocol()

        ' When either SignalR callback fires, a new lease is requested with GetLease(True).
        InitialiseSignalR(
            Sub()
                GetLease(True)
            End Sub
            )

        InitialiseSignalRHub(
            Sub()
                GetLease(True)
            End Sub
            )


        If LiveLinkConfiguration.LiveLinkSchemaEnabled Then
            Try
                LiveLinkService.InstallSchema(LiveLinkConfiguration.ConnectionString)
            Catch ex As Exception
                LogStatus.Invoke("Error", "Error occurred setting up new LiveLink schema")
                LogEvent(EventLogEntryType.Error, "Exception occurred installing new LiveLink schema. Exception: {0}", ex.ToString)
            End Try
        End If

        If LiveLinkConfiguration.ComprisEnabled Then
            Try
                If LiveLinkConfiguration.ComprisAutoRegisterPddFiles Then
                    ComprisInterop.RegisterPddFilesDLL(False)
                End If
                ComprisInterop.GenerateComprisInteropFile(Application.StartupPath)
            Catch ex As Exception
                LogEvent("Unable to generate the Compris interop file" & vbCrLf & vbCrLf & "Error: " & ex.Message, EventLogEntryType.Warning)
            End Try
        End If

        LogEvent("Live Link Initialised", EventLogEntryType.Information)
        _initialised = True
        Return True

    End Function

    ''' <summary>
    ''' Goes through the ProcessDate setter, so the date is saved to tbStoreInfo and
    ''' ProcessDateChangedEvent is raised.
    ''' </summary>
    Private Sub Import_ProcessDateUpdateEvent(sender As Object, args As ProcessDateEventArgs)
        Me.ProcessDate = args.ProcessDate
    End Sub

    ''' <summary>
    ''' AutoActivateLiveLink runs before the lock is taken. GetLease runs before the import loop
    ''' because that loop passes _sessionKey on to each import. An exception is logged and skips the
    ''' remaining steps, and the Finally block always releases the lock.
    ''' </summary>
    Public Sub Start() Implements ILiveLinkCore.Start

        LogEvent("Live Link started", EventLogEntryType.Information)
        LiveLinkStartTime = Date.Now

        AutoActivateLiveLink()

        Try

            _processing.Lock()

            StartStopMainTimer(True)

            GetLease(True)

            For Each import As ILiveLinkImportConfiguration In _importConfigurationList.Values
                ' An import starts only when it is enabled and an entity ID greater than zero is
                ' available, and reading EntityID may load it from storage.
                If import.Enabled AndAlso EntityID > 0 Then
                    import.Start(EntityID, _sessionKey, _liveLinkID)
                End If
            Next

            AutoStartPOSSpecific()

            If UseSyncLocalUsers() Then
                SyncLocalUsers()
            End If

            ' Must performed after POS specific Autostart, where the data upload has been enabled
            SignalRStart()


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting LiveLink. Exception: {0}", ex.ToString())
        Finally
            _processing.Unlock()
        End Try

    End Sub

    ''' <summary>
    ''' The main timer is stopped even before initialisation. Without initialisation, the only other
    ''' step is cancelling any pending delayed start, so the import list, which is built in
    ''' Initialise, is not touched.
    ''' </summary>
    Public Sub [Stop]() Implements ILiveLinkCore.Stop

        LogEvent("Live Link stopped", EventLogEntryType.Information)
        StartStopMainTimer(False)


        If Not _initialised Then
            _timerDelayedInitialise.Enabled = False
            Exit Sub
        End If

        For Each import As ILiveLinkImportConfiguration In _importConfigurationList.Values
            ' Uses the same condition as Start, so only imports that could have been started are
            ' stopped.
            If import.Enabled AndAlso EntityID > 0 Then
                import.Stop(EntityID)
            End If
        Next

        AutoStopPOSSpecific()

        SignalRStop()

    End Sub

    ''' <summary>
    ''' Shared handler that copies each migration step message to the client log.
    ''' </summary>
    Private Shared Sub LogConfigMigration(sender As Object, e As MigrationStepEventArgs)
        MxClientLogger.LogInfo(e.Message)
    End Sub

    ' Move settings in old format to the new format if required.
    Private Sub UpdateAppsettings()

        ' Runs only when the new key is absent and the old key exists. Save then writes both the
        ' copied connection string and the placeholder text that replaces the old value.
        If Not LiveLinkConfiguration.ConnectionString_KeyExists AndAlso LiveLinkConfiguration.SQL_DB_Connect_KeyExists Then
            ' Upgrade the connection string to the new format if not present.
            LiveLinkConfiguration.ConnectionString = LiveLinkConfiguration.SQL_DB_Connect
            LiveLinkConfiguration.SQL_DB_Connect = "Obsolete - Use ConnectionString"
            Brinofen.Configuration.MxAppSettingsBase.Save()
        End If

    End Sub

    ''' <summary>
    ''' The file pattern is applied first, and then the lower-cased name is checked for livelink.
    ''' Any error while listing or deleting is discarded, so the caller never sees an exception.
    ''' </summary>
    Private Sub RemoveLiveLinkShortCuts(ByVal path As String)
        Try
            Dim dirinfo As DirectoryInfo
            Dim files() As FileInfo
            dirinfo = New DirectoryInfo(path)
            files = dirinfo.GetFiles("*livelink*.lnk")
            For Each _file As FileInfo In files
                If _file.Name.ToLower.Contains("livelink") Then
                    _file.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
