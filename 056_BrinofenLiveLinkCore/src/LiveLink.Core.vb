Imports System.Threading
Imports System.Globalization
Imports Brinofen.LiveLink.Interface
Imports RENVATEC.Utilities
Imports Brinofen.POS.Common
Imports Brinofen.TrafficData.AlertSystems
Imports Brinofen.POS.TimePunchImport
Imports Brinofen.POS.Common.eRetailer
Imports Brinofen.POS.ARTS
Imports Brinofen.POS.Gaap
Imports Brinofen.POS.ICG
Imports Brinofen.POS.InTouch
Imports Brinofen.POS.iPOS
Imports Brinofen.POS.Micros
Imports Brinofen.POS.MicrosoftRMS
Imports Brinofen.POS.Octane
Imports Brinofen.POS.Panasonic
Imports Brinofen.POS.Compris
Imports Brinofen.POS.PAR
Imports Brinofen.POS.POSI
Imports Brinofen.POS.POSixml
Imports Brinofen.POS.Radiant
Imports Brinofen.POS.RPOS
Imports Brinofen.POS.SpeedOfService
Imports Brinofen.POS.SUS
Imports Brinofen.POS.Uniwell
Imports Brinofen.POS.Evralin
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.POS.Aloha
Imports Brinofen.Services.LiveLink

Partial Public Class LiveLinkCore
  Implements ILiveLinkCore



  'The following variables are used to maintain the configuration



  'The session key is used to manage the lease, so that we can shuffle data

  'The Import Config

  '***** Log Status Event - This is used to log values and status information on LiveLink 

  ''' <summary>
  ''' Forces an import to run out of the normal schedule. This is only callable where all other processing is stopped.
  ''' </summary>
  Public Sub ForceImport() Implements ILiveLinkCore.ForceImport

    ' A non-positive EntityID means the site is not configured, so nothing is imported and the
    ' lock is never taken.
    If EntityID <= 0 Then
      LogStatus.Invoke("Error...", "EntityID is undefined.")
      Return
    End If

    ' TryLock does not wait. If a poll or send already holds the lock, this call only logs and
    ' returns.
    If _processing.TryLock Then
      Try
        For Each oImportConfiguration As ILiveLinkImportConfiguration In _importConfigurationList.Values
          ' CancelFlag is not cleared here. It is only reset in DoPollData's Finally, so a cancel
          ' raised during this loop stays set until the next timer poll finishes.
          If CancelFlag Then Exit For
          If oImportConfiguration.GatewayEnabled Then
            RunImport(oImportConfiguration, True)
          End If
        Next
        LogStatus.Invoke("Info...", "Import complete.")
      Catch ex As Exception
        LogStatus.Invoke("Error...", $"Failed to run force import. Ex: {ex}")
      Finally
        ' The unlock must stay in Finally; if it is skipped, every later TryLock fails and the
        ' timer poll never does work again.
        _processing.Unlock()
      End Try
    Else
      LogStatus.Invoke("Error...", "Failed to run import! a process is already running")
    End If
  End Sub

  ''' <summary>
  ''' This overload takes the _processing lock, so it does not run at the same time as a timer
  ''' poll or another forced operation.
  ''' </summary>
  Public Sub ForceImport(ByVal importType As LiveLinkImportType) Implements ILiveLinkCore.ForceImport
    If EntityID <= 0 Then
      LogStatus.Invoke("Error...", "No entityID set. Site is not configured")
      Return
    End If

    ' A type missing from the list and a type present but gateway-disabled are rejected with
    ' different messages.
    If Not _importConfigurationList.ContainsKey(importType) Then
      LogStatus.Invoke("Error...", $"{EnumUtils(Of LiveLinkImportType).GetClassName(importType)} can not be run. It is not enabled.")
      Return
    End If

    With _importConfigurationList.Item(importType)
      If Not .GatewayEnabled Then
        LogStatus.Invoke("Error...", $"{EnumUtils(Of LiveLinkImportType).GetClassName(importType)} can not be run. Gateway is not enabled.")
        Return
      End If
    End With

    If _processing.TryLock Then
      Try
        RunImport(_importConfigurationList.Item(importType), True)
      Finally
        _processing.Unlock()
      End Try
    Else
      LogStatus.Invoke("Error...", "Failed to run import! a process is already running")
    End If
  End Sub

  ''' <summary>
  ''' Runs an import out of sync with the normal schedule - used to force imports. Does not disable the normal schedule or processing like ForceImport() does.
  ''' </summary>
  ''' <param name="importConfiguration">The config to run</param>
  ''' <param name="force">Forces import for certain POS types</param>
  ''' <remarks></remarks>
  Private Sub RunImport(ByVal importConfiguration As ILiveLinkImportConfiguration, Optional ByVal force As Boolean = False)
    ' Every failure, including an unknown type or a configuration of the wrong class for its
    ' ImportType (InvalidCastException from CType), is caught and logged here. It never reaches
    ' the caller.
    Try
      'check to see if there is a cancel flag
      If CancelFlag Then
        ' Returning from inside Try still runs Finally. A cancelled import is therefore stamped as
        ' polled, and ImportCompleteEvent fires without a matching ImportBeginEvent.
        Return
      End If

      RaiseEvent ImportBeginEvent(Me, New ImportEventArgs(importConfiguration.ImportType))
      Select Case importConfiguration.ImportType
        Case LiveLinkImportType.Aloha
          ProcessAloha(CType(importConfiguration, AlohaConfiguration))
        Case LiveLinkImportType.Compris
          ProcessCompris(CType(importConfiguration, ComprisConfiguration))
        Case LiveLinkImportType.ComprisIXVEVIK
          ProcessComprisIXVEVIK(CType(importConfiguration, ComprisIXVEVIKConfiguration))
        Case LiveLinkImportType.ComprisIXVEVIKUpdates
          ProcessComprisIXVEVIKUpdates(CType(importConfiguration, ComprisIXVEVIKUpdatesConfiguration))
        Case LiveLinkImportType.ComprisPollFiles
          ProcessComprisPollFiles(CType(importConfiguration, ComprisPollFilesConfiguration))
        Case LiveLinkImportType.ICG
          ProcessICG(CType(importConfiguration, ICGConfiguration))
        Case LiveLinkImportType.Intouch
          ProcessIntouch(CType(importConfiguration, IntouchConfiguration))
        Case LiveLinkImportType.iPOS
          ProcessiPOS(CType(importConfiguration, iPOSConfiguration), force)
        Case LiveLinkImportType.iPOSProduct
          UpdateiPOSProducts(CType(importConfiguration, iPOSConfiguration))
        Case LiveLinkImportType.iPOSStaff
          UpdateiPOSStaff(CType(importConfiguration, iPOSConfiguration))
        Case LiveLinkImportType.Micros
          ProcessMicros(CType(importConfiguration, MicrosConfiguration), force)
        Case LiveLinkImportType.MicrosoftRMS
          ProcessRMS(CType(importConfiguration, RMSConfiguration))
        Case LiveLinkImportType.Octane
          ProcessOctane(CType(importConfiguration, OctaneConfiguration))
        Case LiveLinkImportType.OfflineCashupInfo
          ' These two cases ignore the configuration object; only the import type chooses the
          ' action.
          RetrieveOfflineCashupInfo(0)
        Case LiveLinkImportType.OfflineCashupSend
          ProcessOfflineCashup(CType(importConfiguration, OfflineCashupSendConfiguration))
        Case LiveLinkImportType.OfflineCashupSettings
          RetrieveOfflineCashupSettings()
        Case LiveLinkImportType.Panasonic
          ProcessPanasonic(CType(importConfiguration, PanasonicConfiguration))
        Case LiveLinkImportType.PARExalt4
          ProcessPar(CType(importConfiguration, PARExaltConfiguration))
        Case LiveLinkImportType.POSI
          ProcessPosi(CType(importConfiguration, POSIConfiguration))
        Case LiveLinkImportType.Radiant
          ProcessRadiant(CType(importConfiguration, RadiantConfiguration))
        Case LiveLinkImportType.ServiceReport
          ProcessServiceReport(CType(importConfiguration, ServiceReportConfiguration))
        Case LiveLinkImportType.Uniwell
          ProcessUniwell(CType(importConfiguration, UniwellConfiguration))
        Case LiveLinkImportType.ZKFingerprint
          ProcessZKFingerprintsTA(CType(importConfiguration, ZKFingerprintConfiguration))
        Case LiveLinkImportType.ZKFirmware
          UpdateZKFirmware(CType(importConfiguration, ZKFingerprintConfiguration), "main.gz", True)
        Case LiveLinkImportType.POSixml
          ProcessPOSixml(CType(importConfiguration, POSixmlImportConfiguration))
        Case LiveLinkImportType.Evralin
          ProcessEvralin(CType(importConfiguration, EvralinImportConfiguration))
        Case LiveLinkImportType.RPOS
          ProcessRPOS(CType(importConfiguration, RPOSImportConfiguration))
        Case LiveLinkImportType.IntouchMenuPackage
          ProcessIntouchMenuPackage(CType(importConfiguration, IntouchMenuPackageConfiguration))
        Case LiveLinkImportType.Obrerix
          ProcessPosCommon()
        Case LiveLinkImportType.TimePunchImport
          ProcessTimePunchImport(CType(importConfiguration, TimePunchImportConfiguration))
        Case LiveLinkImportType.SUS
          ProcessSUSImport(CType(importConfiguration, SUSImportConfiguration))
        Case LiveLinkImportType.AlertSystemsTrafficData
          ProcessTrafficData(CType(importConfiguration, AlertSystemsTrafficDataConfiguration))
        Case LiveLinkImportType.ACTAtek
          ProcessPosCommon()
        Case LiveLinkImportType.NewPOSSummary
          ProcessPosCommon()
        Case LiveLinkImportType.HomeService
          ProcessPosCommon()
        Case LiveLinkImportType.IXVIRO
          ProcessPosCommon()
        Case LiveLinkImportType.NewPOSSOS
          ProcessPosCommon()
        Case LiveLinkImportType.Arts
          ProcessArtsImport(CType(importConfiguration, ArtsImportConfiguration))
        Case LiveLinkImportType.Gaap
          ProcessGaap(CType(importConfiguration, GaapConfiguration))
        Case LiveLinkImportType.NewPOS
          ProcessNewPOS(CType(importConfiguration, NewPOSConfiguration), force)
        Case LiveLinkImportType.NewPOSTLD
          ProcessNewPOSTLD(CType(importConfiguration, Brinofen.POS.NewPOSTLD.NewPOSTLDImportConfiguration))
        Case LiveLinkImportType.NAXML
          ProcessNAXML(CType(importConfiguration, Brinofen.POS.NAXML.NAXMLImportConfiguration))
        Case LiveLinkImportType.Retalix
          ProcessRetalix(CType(importConfiguration, Brinofen.POS.Retalix.RetalixImportConfiguration))
        Case LiveLinkImportType.Breeze
          ProcessBreeze(CType(importConfiguration, Brinofen.POS.Breeze.BreezeImportConfiguration))
        Case Else
          ' Thrown only to reach the Catch below, which logs it.
          Throw New NotImplementedException($"Import type:[{importConfiguration.ImportType}] is not implemented")
      End Select
    Catch ex As System.Exception
      LogEvent(EventLogEntryType.Error, "Exception occurred running import:[{0}]. Exception: {1}", importConfiguration.ImportType, ex.ToString())
    Finally
      'Set first poll 
      importConfiguration.FirstPollComplete = True
      ' Set even when the import failed, so a failing import is not retried until a full
      ' PollInterval has passed. DoPollData compares against the same local Date.Now.
      importConfiguration.LastPoll = Date.Now

      RaiseEvent ImportCompleteEvent(Me, New ImportEventArgs(importConfiguration.ImportType))
    End Try
  End Sub

  Public Sub ForceProcessing() Implements ILiveLinkCore.ForceProcessing
    If _processing.TryLock Then
      Try
        'Allow data to be sent, regardless of commsbackoff
        OK_To_Send = True

        'Set _sessionKey to "" when _conditionalSessionKey is set. This is used to pass scenario where lease is terminated above 4.7.70 and below
        If _sessionKey = "" And _conditionalSessionKey <> "" Then
          ExpireLease()
        End If

        'Do not return from functions when error occurs - simply log and keep going; otherwise _processing.Unlock() will not be called and timer will be disabled permanently
        SendAllData()
        If ImportEnabled(LiveLinkImportType.OfflineCashupSend) Then
          RunImport(_importConfigurationList(LiveLinkImportType.OfflineCashupSend))
        End If
        ProcessLiveSync(True)
        RetrieveMessage()
      Catch ex As System.Exception
        LogEvent(EventLogEntryType.Error, "Exception occurred forcing process of data. Exception: {0}", ex.ToString())
      Finally
        _processing.Unlock()
      End Try
      LogStatus.Invoke("Info...", "Processing complete.")
    Else
      LogStatus.Invoke("Error...", "Failed to force processing! a process is already running")
    End If
  End Sub

  ''' <summary>
  ''' Flips CancelFlag in modLiveLink.CancelFlag = True . The processes in the running processing loop will check this flag to terminate gracefully before completing - and hence unlocking the processing semaphore.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub CancelProcesing() Implements ILiveLinkCore.CancelProcesing
    If _processing.Locked Then 'before cancelling make sure that something is running
      ' Only meaningful while a process holds the lock. The running loops check the flag between
      ' import configurations, not inside an import.
      CancelFlag = True
    End If
  End Sub

  Public Sub SendData() Implements ILiveLinkCore.SendData
    If _processing.TryLock Then
      Try
        SendAllData()
      Catch ex As Exception
        LogEvent(EventLogEntryType.Error, "Exception occurred sending data. Exception: {0}", ex.ToString())
      Finally
        _processing.Unlock()
      End Try
      LogStatus.Invoke("Info...", "Send complete.")
    Else
      LogStatus.Invoke("Error...", "Failed to send data! a process is already running")
    End If
  End Sub

  Private Sub SendAllData()
    'send data from the database to the server
    SendDataToServer()
    SendConfigurableData()
    'Remove records that are older than the days to keep data for.
    PurgeAllOldData(LiveLinkConfiguration.Use_ODBC_DB_Connect, LiveLinkConfiguration.DaysBeforeObsolete, LiveLinkConfiguration.POSType, False)
    ' Reached only if all three steps return without throwing. Otherwise CurrentCount keeps
    ' rising, and the next timer poll tries the send again.
    CurrentCount = 0
  End Sub

  Public Sub PollData(sender As Object, e As Timers.ElapsedEventArgs) Handles _timerPoll.Elapsed
    Try
      _lastTimerPollElapsed = Date.Now

      ' Timer callbacks run on thread-pool threads, which do not keep a culture set earlier. Later
      ' date formatting, such as the ':' time separator in UpdateLastSuccessfulCommunication,
      ' depends on this culture.
      Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
      Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-AU", False)


      'Disable Timer to avoid re-entrancy while polling data. Timer is enabled again once polling has completed or fails
      _timerPoll.Stop()
      ' Stopping the timer does not cancel an Elapsed already queued. The TryLock in DoPollData is
      ' what finally keeps two polls from overlapping.
      DoPollData(PollReasonType.OneMinuteTimer)


    Catch ex As System.Exception
      LogEvent(EventLogEntryType.Error, "Exception occurred when polling timer elapsed. Exception: {0}", ex)
    Finally
      'restart the timer after all processing completes (or after an exception occurs)
      _timerPoll.Start()
      _lastTimerPollRestart = Date.Now
    End Try

  End Sub


  Private Sub DoPollData(pollReason As PollReasonType)
    Dim awakeThreshold As Integer
    If _processing.TryLock Then
      Try
        If pollReason = PollReasonType.OneMinuteTimer Then
          'Request messages and auto keep alive
          AwakeCount += 1
          If HasConditionalLease() Then
            ' With a conditional lease the awake call happens half as often. For example,
            ' _awakeInterval 5 gives an awake every 10 timer polls.
            awakeThreshold = _awakeInterval * 2
          Else
            awakeThreshold = _awakeInterval
          End If
          If AwakeCount >= awakeThreshold Then
            If ProcessAwake(False) Then
              ' The counter is reset only on success, so a failed awake is retried on every poll
              ' once the threshold is reached.
              AwakeCount = 0
            End If
          End If
        End If

        ' Imports stop while the database limit applies, but sending below still runs, so the
        ' backlog can drain.
        If EntityID > 0 AndAlso Not DatabaseLimitExceeded() Then
          For Each oImportConfiguration As ILiveLinkImportConfiguration In _importConfigurationList.Values
            'check to see if there is a cancel flag
            If CancelFlag Then
              Exit For '    then exit it
            End If

            If oImportConfiguration.GatewayEnabled Then
              ' A first poll, and any NewDataAvailable poll, run regardless of PollInterval.
              If pollReason <> PollReasonType.NewDataAvailable AndAlso oImportConfiguration.FirstPollComplete Then
                ' The import is skipped until strictly after LastPoll plus PollInterval. For
                ' example, last poll 10:00 with interval 5 skips through 10:05 and runs on the
                ' first poll after it.
                If oImportConfiguration.LastPoll.AddMinutes(oImportConfiguration.PollInterval) >= Date.Now Then
                  Continue For
                End If
              End If

              RunImport(oImportConfiguration)
            End If
          Next

        End If

        'Send all data to server
        If pollReason = PollReasonType.NewDataAvailable Then
          SendAllData()
        Else
          CurrentCount += 1
          ' For example, _flowInterval 5 sends on every fifth timer poll; SendAllData sets the
          ' counter back to 0.
          If CurrentCount >= _flowInterval Then
            SendAllData()
          End If
        End If
        ProcessLiveSync(False)

        'Run processes that have their own inbuilt gateway enable check
        AutoKeepAlive()

        If _messageWaiting Then
          RetrieveMessage()
        End If

        'syncing config replaced by message
        CheckSyncLocalUsers()
        CheckAction()

        'CLOCKONIMPORT REQUIREMENT
        If LiveLinkConfiguration.TimeClockAvailable Then RunCommands()

        If LiveLinkConfiguration.MRDConnectionString_KeyExists Then PurgeOldMRDData(LiveLinkConfiguration.DaysBeforeObsolete)

      Catch ex As System.Exception
        LogEvent(EventLogEntryType.Error, "Exception occurred actioning main polling tasks (PollReason={1}). Exception: {0}", ex.ToString(), pollReason.ToString())

      Finally
        'Reset the cancel process flag after each poll
        CancelFlag = False
        ' A cancel therefore affects only the poll running when it was raised. The flag is not
        ' cleared when TryLock fails.
        _processing.Unlock()

      End Try
    Else
      LogEvent(EventLogEntryType.Error, "DoPollData error. Some other process lock Livelink at {0}", DateTime.Now)
    End If
  End Sub

  Private Sub CommunicationsBackOff()
    'This should never be called unless communications are down.

    'reduce count for current backoff 
    CommsBackoffCount = Math.Max(CommsBackoffCount - 1, 0)

    'Lift backoff when counter reaches 0 
    If CommsBackoffCount = 0 Then
      ' Same countdown as tmrCommsBackoff_Tick: a count already at 0 stays 0 and sending is
      ' re-allowed.
      OK_To_Send = True                         ' Send allowed
    End If


  End Sub

  Private Sub SuccessfulCommunications()
    OK_To_Send = True                           ' Send allowed
    ' The next backoff after any success pauses for 1 tick, then escalates again from there.
    CommsBackoffMinutes = 1                     ' Start at 1 min if need to backoff
    UpdateLastSuccessfulCommunication()
  End Sub

  Private Function DatabaseLimitExceeded() As Boolean
    'This prevents poseidon from being run on micros POS type until commissioning has been released.
    If LiveLinkConfiguration.POSType.ToUpper = "MICROS" Then Return False

    If LiveLinkConfiguration.LimitDatabaseSize Then

      'Database limit has been exceeded in the past
      If _databaseSizeExceeded Then

        ' Inside the pause window this returns True without recounting records. Both sides use
        ' UtcNow, so changes to local clock time do not move the window.
        If _databaseSizeExceededTimeout.AddMinutes(LiveLinkConfiguration.LimitExceededPause) > DateTime.UtcNow Then 'Database limit must be exceeded
          LogStatus.Invoke("Error...", $"Processing is paused for {LiveLinkConfiguration.LimitExceededPause} minutes due to database size...")
          Return True
        End If

        ' After the window expires the counts are taken again, and a still-oversized database
        ' starts a new window at once.
        ResetDatabaseSizeExceeded()
      End If

      'Check record count
      If LiveLinkConfiguration.LimitTotalRecords > 0 Then
        ' A limit of 0 or less turns this check off. Only a count strictly above the limit trips
        ' it.
        _databaseTotalRecords = SalesMainService.GetRecordCount()
        If _databaseTotalRecords > LiveLinkConfiguration.LimitTotalRecords Then
          SetDatabaseSizeExceeded()
          LogStatus.Invoke("Error...", $"Maximum database size has been exceeded (total records {_databaseTotalRecords})")
          Return True
        End If

      End If

      'Check unsynced record count
      If LiveLinkConfiguration.LimitUnsyncedRecords > 0 Then
        _databaseTotalUnsyncedRecords = SalesMainService.GetUnsyncedRecordCount()
        If _databaseTotalUnsyncedRecords > LiveLinkConfiguration.LimitUnsyncedRecords Then
          SetDatabaseSizeExceeded()
          LogStatus.Invoke("Error...", $"Maximum database size has been exceeded (total unsynced records {_databaseTotalUnsyncedRecords})")
          Return True
        End If

      End If

    End If

    Return False 'Database limit is not enabled or total records limit has not been reached
  End Function

  Private Sub SetDatabaseSizeExceeded()
    _databaseSizeExceeded = True
    _databaseSizeExceededTimeout = DateTime.UtcNow
  End Sub

  Private Sub ResetDatabaseSizeExceeded()
    _databaseSizeExceeded = False
    ' Nothing for a DateTime is DateTime.MinValue, not a null value.
    _databaseSizeExceededTimeout = Nothing
  End Sub

  ''' <summary>
  ''' This is connected to the  _timerCommsBackoff. when the backoff comms timer runs out this will reconfirm. If 
  ''' this function should be called periodically and lower the CommsBackoffCount until it reaches 0.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub tmrCommsBackoff_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _timerCommsBackoff.Elapsed
    'reset CurrentCulture to avoid incorrect format Datetime in japan env
    Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
    Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-AU", False)

    ' One tick removes one unit of the pause. OK_To_Send is never set False here; that only
    ' happens in BackOffCommunications.
    CommsBackoffCount = Math.Max(CommsBackoffCount - 1, 0)
    'Lift backoff when counter reaches 0
    If CommsBackoffCount = 0 Then
      OK_To_Send = True                         ' Send allowed
    End If
  End Sub

  Private Sub BackOffCommunications(ByVal disablePing As Boolean, Optional ByVal ForcedBackoffInterval As Int32 = -1)
    'This should never be called unless communications are down. 

    If disablePing Then
      PingEnabled = False
    End If

    ' Disable and increase backoff interval, then start backoff timer
    _timerCommsBackoff.Stop()

    'Use AlertMessage delay when received it, otherwise use the current backoffMinutes
    If ForcedBackoffInterval <> -1 Then
      'block force more than max commsbackoffMinutes require in config
      CommsBackoffCount = Math.Max(Math.Min(ForcedBackoffInterval, LiveLinkConfiguration.MaxCommsBackoffMinutes), 1)
      'Save backoff to be able to go back to current interval once alert message interval is completed
      CommsBackoffMinutes = CommsBackoffCount
    Else
      ' The pause uses the value from before the step increase below, so each call pauses for the
      ' current step and prepares the next.
      CommsBackoffCount = CommsBackoffMinutes
    End If

    LogStatus.Invoke("Pause ...", "Sending is paused for " & CommsBackoffCount & " minute(s)")


    'Alter the values to follow specified intervals for backoff time
    Select Case CommsBackoffMinutes
      Case 0 To 4
        CommsBackoffMinutes += 1
      Case 5 To 25
        CommsBackoffMinutes += 5
      Case 26 To 50
        CommsBackoffMinutes += 10
      Case 51 To 150
        CommsBackoffMinutes += 30
      Case Else
        CommsBackoffMinutes += 60
    End Select

    CommsBackoffMinutes = Math.Min(CommsBackoffMinutes, LiveLinkConfiguration.MaxCommsBackoffMinutes)

    ' Sending is blocked only through OK_To_Send. It is lifted by the tick countdown,
    ' SuccessfulCommunications or ForceProcessing.
    OK_To_Send = False                          ' Send not allowed
    _timerCommsBackoff.Start()                       ' Restart backoff timer
  End Sub

  Private Sub UpdateLastSuccessfulCommunication()
    Try
      Select Case LiveLinkConfiguration.POSType.ToUpper
        Case "MICROS"
          'do not use the tbStoreInfo as it's deprecated

        Case "PIXELPOINT"
          'do not use the tbStoreInfo as it's deprecated

        Case Else
          'Always update LastAwake
          Dim sql As String = String.Format("UPDATE tbStoreInfo SET LastAwake='{0:yyyyMMdd HH:mm:ss}'", DateTime.Now)
          Dim sError As String = String.Empty
          If Not RENVATECGeneric_Execute(sql, sError) Then
            ' Argument {0} is the line break and {1} the error text, so the message spans several
            ' lines.
            LogEvent(EventLogEntryType.Error, "Error occurred updating last communication time. SQL: {0}{0}{1}{0}", vbCrLf, sError)
          End If

      End Select
    Catch ex As Exception
      LogEvent(EventLogEntryType.Error, "Exception occurred updating last communication time. Exception: {0}{0}{1}{0}", vbCrLf, ex.ToString())
    End Try
  End Sub

  Private Function Is_OK_To_Send() As Boolean
    If OK_To_Send Then
      Return True
    Else
      LogStatus.Invoke("Sending skipped ...", "Communications are still paused for " & CommsBackoffCount & " minute(s)")
      Return False
    End If
  End Function


  Private Sub ProcessResponse(ByVal MyLiveLinkResponse As LiveLinkResponse, Optional ByVal Backoff As Boolean = False)
    With MyLiveLinkResponse
      Select Case .ResponseCode
        ' Do not disable communications for info and valid codes
        Case LiveLinkResponseCode.Confirmation  ' 7
        Case LiveLinkResponseCode.InfoMessage   ' 8
        Case LiveLinkResponseCode.GenericError  ' 9
        Case LiveLinkResponseCode.BacklogDisplay    ' 12
        Case LiveLinkResponseCode.Offline   ' 13
          ' Store is temporarily offline (.ResponseNumber specifies the estimated minutes until resume communications)
          LogStatus.Invoke("", "Store is temporarily offline")
          ' Offline and permanent offline always back off, whatever the Backoff argument. The
          ' server's minutes are clamped inside BackOffCommunications.
          BackOffCommunications(True, .ResponseNumber)
        Case LiveLinkResponseCode.OfflinePermanent  ' 14
          ' Store is permanently offline
          LogStatus.Invoke("", "Store is offline")
          BackOffCommunications(True, LiveLinkConfiguration.MaxCommsBackoffMinutes)
        Case LiveLinkResponseCode.RequestActivation ' 4
          ' Store not yet activated
          LogStatus.Invoke("", "Store not yet activated")
          If Backoff Then
            BackOffCommunications(True)
          End If
          ' Ping is disabled even when Backoff is False.
          PingEnabled = False                    ' Server does not respond to pings when offline
        Case LiveLinkResponseCode.RequestRelease    ' 5
          ' Lease expired
          LogStatus.Invoke("", "Lease expired")
          ' Expire lease (including local session key)
          ExpireLease()
          If Backoff Then
            ' Lease expiry is the only backoff case that leaves ping enabled.
            BackOffCommunications(False)
          End If
        Case LiveLinkResponseCode.RejectLease   ' 6
          ' Lease rejected
          LogStatus.Invoke("", "Lease rejected")
          ' Expire lease (including local session key)
          ExpireLease()
          If Backoff Then
            BackOffCommunications(True)
          End If
          PingEnabled = False                    ' Server does not respond to pings when no lease
        Case LiveLinkResponseCode.InvalidConfiguration  ' 3
          ' Invalid configuration
          LogStatus.Invoke("", "Invalid configuration")
          If Backoff Then
            BackOffCommunications(True)
          End If
          PingEnabled = False                    ' Server does not respond to pings when invalid configuration is received
        Case LiveLinkResponseCode.DataError, _
            LiveLinkResponseCode.DataError_Commit  ' 2, 10
          ' Data error
          LogStatus.Invoke("", "Data Error")
          If Backoff Then
            BackOffCommunications(True)
          End If
          PingEnabled = False                    ' Unknown server state when error is received
        Case LiveLinkResponseCode.DataError_InvalidStoreId  ' 11
          LogStatus.Invoke("", "Data Error - Invalid store id")
          If Backoff Then
            BackOffCommunications(True)
          End If
          PingEnabled = False                    ' Unknown server state when error is received
        Case LiveLinkResponseCode.ChangePingFreqAndBackoff   ' 1
          LogStatus.Invoke("", "An unknown error has occured")
          If Backoff Then
            BackOffCommunications(True)
          End If
          PingEnabled = False                    ' Unknown server state when error is received
      End Select
    End With
  End Sub

  ''' <summary>
  ''' This returns a string for field names to bring back. 
  ''' This is needed because different POS systems have different field orders.
  ''' Live sync will use this to know which fields to bring back in order to send data to the server.
  ''' For the default POS of aloha "*" will be used as the order of the fields is the same as the server.
  ''' This function needs to be updated if existing LiveSync databases need have their order modified.
  ''' </summary>
  Public Shared Function GettbSalesMainFields(ByVal myPOSType As String) As String
    Dim mySelect = "*"

    ' Matching ignores case and surrounding spaces. POS types other than MICROS and ALOHA get "*",
    ' so column order then follows the table itself.
    Select Case myPOSType.Trim.ToUpper
      Case "MICROS"
        mySelect = ""
        mySelect = mySelect & "SalesMainID, "
        mySelect = mySelect & "RecordType, "
        mySelect = mySelect & "TransactionID, "
        mySelect = mySelect & "RecordSubType, "
        mySelect = mySelect & "EntityID, "
        mySelect = mySelect & "RegisterID, "
        'Note - UTCDate below is actually the local time as configured in the Micros POS error! DO NOT CHANGE! Now called PollDate
        mySelect = mySelect & "convert(varchar, datepart(day, polldate)) + '-' + datename(month, polldate) + '-' + convert(varchar, datepart(year, polldate)) + ' ' + convert(varchar, datepart(hour, polldate)) + ':' + Right('0' + convert(varchar, datepart(minute, polldate)), 2) + ':' + Right('0' + convert(varchar, datepart(second, polldate)), 2) as PollDate, "

        mySelect = mySelect & "PollCount, "
        mySelect = mySelect & "PollAmount, "
        mySelect = mySelect & "ClerkID, "
        mySelect = mySelect & "ClerkName, "
        mySelect = mySelect & "CustomerID, "
        mySelect = mySelect & "Synced, "
        mySelect = mySelect & "PLUCodeID, "
        mySelect = mySelect & "PLUCode, "
        mySelect = mySelect & "SequenceNo, "
        mySelect = mySelect & "Flag, "

        mySelect = mySelect & "ApplyTax, "
        mySelect = mySelect & "PriceLevel, "
        mySelect = mySelect & "SyncToken, "
        mySelect = mySelect & "ParentID, "
        mySelect = mySelect & "IFNULL(BusinessDay,NULL,convert(varchar, datepart(day, BusinessDay)) + '-' + datename(month, BusinessDay) + '-' + convert(varchar, datepart(year, BusinessDay)) + ' ' + convert(varchar, datepart(hour, BusinessDay)) + ':' + Right('0' + convert(varchar, datepart(minute, BusinessDay)), 2) + ':' + Right('0' + convert(varchar, datepart(second, BusinessDay)), 2)) as BusinessDay, "
        mySelect = mySelect & "TransactionVersion, "
        mySelect = mySelect & "ItemDiscount, "
        ' The server expects POSTransactionID; for Micros it is filled from MicrosId.
        mySelect = mySelect & "MicrosId as POSTransactionID, "
        mySelect = mySelect & "ItemTax, "
        ' The Micros list ends with SubTypeDescription and has no AdditionalInfo. Its order
        ' differs from the Aloha list, and live sync reads the columns in this order.
        mySelect = mySelect & "SubTypeDescription"
        Return mySelect
      Case "ALOHA"
        mySelect = ""
        mySelect = mySelect & "SalesMainID, "
        mySelect = mySelect & "RecordType, "
        mySelect = mySelect & "TransactionID, "
        mySelect = mySelect & "RecordSubType, "
        mySelect = mySelect & "SubTypeDescription, "

        mySelect = mySelect & "EntityID, "
        mySelect = mySelect & "RegisterID, "
        mySelect = mySelect & "convert(varchar, datepart(day, polldate)) + '-' + datename(month, polldate) + '-' + convert(varchar, datepart(year, polldate)) + ' ' + convert(varchar, datepart(hour, polldate)) + ':' + Right('0' + convert(varchar, datepart(minute, polldate)), 2) + ':' + Right('0' + convert(varchar, datepart(second, polldate)), 2) as PollDate, "

        mySelect = mySelect & "PollCount, "
        mySelect = mySelect & "PollAmount, "
        mySelect = mySelect & "ClerkID, "
        mySelect = mySelect & "ClerkName, "
        mySelect = mySelect & "CustomerID, "
        mySelect = mySelect & "Synced, "
        mySelect = mySelect & "PLUCodeID, "
        mySelect = mySelect & "PLUCode, "
        mySelect = mySelect & "SequenceNo, "
        mySelect = mySelect & "Flag, "

        mySelect = mySelect & "ApplyTax, "
        mySelect = mySelect & "ItemTax, "
        mySelect = mySelect & "ItemDiscount, "
        mySelect = mySelect & "PriceLevel, "
        mySelect = mySelect & "TransactionVersion, "
        mySelect = mySelect & "POSTransactionID, "
        mySelect = mySelect & "SyncToken, "
        mySelect = mySelect & "ParentID, "

        mySelect = mySelect & "BusinessDay, "
        mySelect = mySelect & "AdditionalInfo"
        Return mySelect
      Case Else
        Return mySelect
    End Select
  End Function

End Class
