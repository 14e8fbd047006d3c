' Holds the per-source import routines that the LiveLink core runs when it polls, plus the Radiant
' file listener and the store-list download. Most routines follow one pattern: set a status
' message, build or reuse an importer held on the configuration object, run it, send any exception
' to LogStatus, and clear the status in Finally. NewPOS and iPOS walk day by day from a recovery
' start date up to today and stop at the first day that fails, so the next poll resumes from that
' day. The iPOS routines share the configuration's UpdatingDatabase flag so an import and a manual
' product or staff update never overlap.
Imports System.Windows.Forms
Imports Brinofen.LiveLink.Interface
Imports Brinofen.TrafficData.AlertSystems
Imports Brinofen.POS.MicrosoftRMS
Imports Brinofen.POS.Octane
Imports Brinofen.POS.InTouch
Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Composite
Imports Brinofen.POS.Common.modLiveLink
Imports Brinofen.POS.Common.Interfaces
Imports Brinofen.POS.NewPOSSummary
Imports Brinofen.POS.NewPOSTLD
Imports Brinofen.POS.Radiant
Imports Brinofen.POS.Evralin
Imports Brinofen.POS.Aloha
Imports RENVATEC.Utilities
Imports MxClient.BusinessObjects
Imports System.Runtime.Serialization.Formatters.Binary
Imports Brinofen.LiveLink.Data
Imports System.Configuration
Imports System.IO
Imports Newtonsoft.Json
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.Data.SqlClient
Imports System.Web.Http.Results
Imports Brinofen.POS.Common.modUtilities
Imports Brinofen.POS.EasyClock
Imports Brinofen.Services.LiveLink
Imports System.Web.UI.WebControls
Imports Brinofen.POS.Common.BusinessObjects
Imports Brinofen.POS.Common.BusinessObjects.CustomPropertyGroup
Imports Brinofen.POS.iPOS
Imports Brinofen.POS.POSixml
Imports Brinofen.POS.RPOS
Imports Brinofen.BusinessObjects.DORLEZA
Imports Brinofen.NewPOS
Imports MxClient.Services
Imports Brinofen.POS.ZKSoftware
Imports Brinofen.POS.TimePunchImport
Imports Brinofen.POS.SUS
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.Common
Imports Microsoft.AspNet.SignalR.Client
Imports Brinofen.POS.ARTS
Imports Brinofen.POS.Gaap
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.POS.SpeedOfService

Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region "Private Members"

#End Region

    ''' <summary>
    ''' A new IntouchMenuPackage is built on every call and released afterwards, so no importer
    ''' state carries between polls. Only ex.Message is logged here, while most other routines log
    ''' the full ex.ToString.
    ''' </summary>
    Private Sub ProcessIntouchMenuPackage(ByVal importConfiguration As IntouchMenuPackageConfiguration)
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New IntouchMenuPackage
            importConfiguration.Import.ProcessOutputFile()
            importConfiguration.Import = Nothing
        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessOctane(ByVal importConfiguration As OctaneConfiguration)
        Try
            SetStatus("Processing...")
            ' The Octane importer is created only once and then reused, so the connection string,
            ' paths and DaysBeforeObsolete reach it only when it is first built.
            If importConfiguration.Import Is Nothing Then importConfiguration.Import = New Octane(LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.OctaneExportFilePath, LiveLinkConfiguration.OctaneWorkingFilePath, EntityID, LiveLinkConfiguration.DaysBeforeObsolete)
            importConfiguration.Import.Process()
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessICG(ByVal importConfiguration As Brinofen.POS.ICG.ICGConfiguration)
        Try
            SetStatus("Processing...")
            ' The ICG importer is built lazily on first use and reused on later polls.
            If importConfiguration.Import Is Nothing Then importConfiguration.Import = New Brinofen.POS.ICG.ICG.ICGProcess(EntityID)
            importConfiguration.Import.Process()
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessRMS(ByVal importConfiguration As RMSConfiguration)
        Try
            SetStatus("Processing...")
            ' The RMS importer is built on first use and reused on later polls.
            If importConfiguration.Import Is Nothing Then importConfiguration.Import = New MicrosoftRMS.RMS(EntityID)
            importConfiguration.Import.Process()
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessNewPOS(ByVal importConfiguration As NewPOSConfiguration, Optional Force As Boolean = False)
        Try
            SetStatus("Processing...")

            If importConfiguration.Import Is Nothing Then
                importConfiguration.Import = New Brinofen.NewPOS.NewPOS(EntityID, LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.NewPOSExportFilePath, LiveLinkConfiguration.NewPOSRegisterListFile, LiveLinkConfiguration.NewPOSPipeName, LiveLinkConfiguration.NewPOSTableVersion)
            End If

            '	first time through processing, if the configuration hasn't been polled before, default the start date to
            '	the configured number of days back

            Dim currentDate As Date
            ' A forced run or the first poll starts NewPOSDaysToRecover days back. For example,
            ' with a value of 3 on 10 Jun the start is 7 Jun, so 7, 8, 9 and 10 Jun are processed.
            If Force OrElse Not importConfiguration.FirstPollComplete Then
                currentDate = Date.Now.AddDays(0 - LiveLinkConfiguration.NewPOSDaysToRecover).Date
            Else
                ' This resumes at the last successfully stored day itself, so that day (usually
                ' today) is processed again and picks up data that arrived after the previous
                ' pass.
                currentDate = importConfiguration.Import.GetLastQueryDate()
                ' Comparing a Date with Nothing tests for the default Date value, which means no
                ' query date has been stored yet.
                If currentDate = Nothing Then
                    ' newpos has nver been run so we need to recover
                    currentDate = Date.Now.AddDays(0 - LiveLinkConfiguration.NewPOSDaysToRecover).Date
                End If
            End If
            ' The end date is inclusive, so today is always processed, and Application.DoEvents
            ' between days keeps the UI responsive during a long catch-up.
            While currentDate <= Date.Now.Date

                '	each day needs to be processed, bail if any single day fails so we can try again next pass
                Application.DoEvents()
                ' The last query date moves forward only after a day succeeds, so a failed day
                ' stays the resume point.
                If (importConfiguration.Import.Process(currentDate)) Then
                    importConfiguration.Import.SetLastQueryDate(currentDate)
                Else
                    Exit While
                End If

                currentDate = currentDate.AddDays(1)
            End While
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessiPOS(ByVal importConfiguration As iPOSConfiguration, Optional Force As Boolean = False)
        ' This check sits before the Try on purpose: exiting here must not run the Finally, which
        ' would clear a flag owned by the update that is still running.
        If importConfiguration.UpdatingDatabase Then
            LogStatus("", "iPOS database update in progress, skipping data import")
            Exit Sub
        End If

        Try
            importConfiguration.UpdatingDatabase = True
            SetStatus("Processing...")

            If importConfiguration.Import Is Nothing Then
                importConfiguration.Import = New iPOS(EntityID, LiveLinkConfiguration.ConnectionString)
            Else
                ' A reused importer is given the current EntityID, because the entity can change
                ' between polls.
                importConfiguration.Import.EntityID = EntityID
            End If

            '	first time through processing, if the configuration hasn't been polled before, default the start date to
            '	the configured number of days back

            Dim currentDate As Date = Me.ProcessDate
            ' With no ProcessDate the run recovers iPOSDaysToRecover days. Otherwise a forced run
            ' or first poll may only pull the start earlier, to iPOSDaysToRecoverOnStartup days
            ' back, and never later. For example, ProcessDate 9 Jun with a startup value of 5 on
            ' 10 Jun gives a start of 5 Jun.
            If currentDate = Nothing Then
                currentDate = Date.Now.AddDays(0 - LiveLinkConfiguration.iPOSDaysToRecover).Date
            Else
                If Force OrElse Not importConfiguration.FirstPollComplete Then
                    If currentDate > Date.Now.AddDays(0 - LiveLinkConfiguration.iPOSDaysToRecoverOnStartup).Date Then
                        currentDate = Date.Now.AddDays(0 - LiveLinkConfiguration.iPOSDaysToRecoverOnStartup).Date
                    End If
                End If
            End If

            ' The chosen start is saved before any processing, so it is kept even if the first day
            ' fails.
            Me.ProcessDate = currentDate

            ' A DaysBeforeObsolete of 0 turns this clamp off. Otherwise the start is never older
            ' than the cutoff: a start 60 days back with a value of 30 becomes 30 days back,
            ' although ProcessDate keeps the older value until a day succeeds.
            If LiveLinkConfiguration.DaysBeforeObsolete <> 0 AndAlso currentDate < Date.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete) Then
                currentDate = Date.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).Date
            End If

            While currentDate <= Date.Now.Date

                '	each day needs to be processed, bail if any single day fails so we can try again next pass
                If importConfiguration.Import.Process(currentDate) Then
                    importConfiguration.Import.SetLastQueryDate(currentDate)
                    ' ProcessDate follows the last successful day, so the next poll resumes there
                    ' and reprocesses it.
                    Me.ProcessDate = currentDate
                Else
                    Exit While
                End If

                currentDate = currentDate.AddDays(1)
            End While

            '	truncate tables in iPOS that may need to be cleaned up
            If LiveLinkConfiguration.DaysBeforeObsolete <> 0 Then
                ' Old cache rows are deleted after the loop, even when the loop stopped early on a
                ' failed day.
                importConfiguration.Import.DeleteFromCache(Date.Now.AddDays(0 - LiveLinkConfiguration.DaysBeforeObsolete).Date)
            End If

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred processing iPOS data. Exception: {0}", ex.ToString)
            LogStatus("Error", ex.ToString)
        Finally
            ' The guard flag is cleared whether the import succeeded or threw.
            importConfiguration.UpdatingDatabase = False
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' The product update uses the same UpdatingDatabase guard as ProcessiPOS. Errors go only to
    ''' the event log and not to LogStatus.
    ''' </summary>
    Private Sub UpdateiPOSProducts(ByVal importConfiguration As iPOSConfiguration)
        If importConfiguration.UpdatingDatabase Then
            LogStatus("", "iPOS database update in progress, cannot action product update")
            Exit Sub
        End If

        Try
            importConfiguration.UpdatingDatabase = True

            SetStatus("Updating iPOS...")

            LogEvent(EventLogEntryType.Information, "Attempt to update iPOS products triggered from UI")

            ' GetLease(True) runs before _liveLinkID and _sessionKey are handed to the update
            ' helper.
            GetLease(True)
            iPOSUpdateHelper.ProcessUpdate(iPOSUpdateHelper.UpdateType.iPOSProductUpdate, _liveLinkID, _sessionKey, CInt(EntityID))

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred doing manual update of all iPOS products. Exception: {0}", ex.ToString)
        Finally
            importConfiguration.UpdatingDatabase = False
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' The staff update works like UpdateiPOSProducts, with the same guard and lease step; only the
    ''' update type differs.
    ''' </summary>
    Private Sub UpdateiPOSStaff(ByVal importConfiguration As iPOSConfiguration)
        If importConfiguration.UpdatingDatabase Then
            LogStatus("", "iPOS database update in progress, cannot action staff update")
            Exit Sub
        End If

        Try
            importConfiguration.UpdatingDatabase = True
            SetStatus("Updating iPOS...")

            LogEvent(EventLogEntryType.Information, "Attempt to update iPOS staff triggered from UI")

            GetLease(True)
            iPOSUpdateHelper.ProcessUpdate(iPOSUpdateHelper.UpdateType.iPOSStaffUpdate, _liveLinkID, _sessionKey, CInt(EntityID))

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred doing manual update of all iPOS staff. Exception: {0}", ex.ToString)
        Finally
            importConfiguration.UpdatingDatabase = False
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessUniwell(ByVal importConfiguration As Brinofen.POS.Uniwell.UniwellConfiguration)
        Try
            SetStatus("Processing...")
            ' Uniwell reports are handled by a shared helper for the current EntityID, and no
            ' importer is stored on the configuration.
            Brinofen.POS.Uniwell.Uniwell.DataHelper.ProcessReports(EntityID)
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessRadiant(ByVal importConfiguration As RadiantConfiguration)
        Try
            SetStatus("Processing...")

            ' Sales files are imported before punch files, and both importers are rebuilt each
            ' call. If the sales import throws, the punch import is skipped for this pass.
            importConfiguration.Import = New RadiantPOS
            importConfiguration.Import.ProcessExportXMLFiles()

            importConfiguration.PunchImport = New RadiantPunch
            importConfiguration.PunchImport.ProcessExportXMLFiles()

        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub StartRadiantListener()
        Try
            If LiveLinkConfiguration.RadiantEnabled Then
                ' The listener is created only once; Start and Stop reuse the same instance.
                If _myRadiantListener Is Nothing Then _myRadiantListener = New RadiantListener
                _myRadiantListener.Start()
                AddHandler _myRadiantListener.FileCreated, AddressOf MyRadiantListener_FileCreated
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting the radiant file listener. Exception: {0}", ex.ToString)
        End Try
    End Sub

    Private Sub StopRadiantListener()
        Try
            If LiveLinkConfiguration.RadiantEnabled Then
                If _myRadiantListener IsNot Nothing Then
                    ' The handler is detached before the listener stops, and the instance is kept
                    ' so a later Start can reuse it.
                    RemoveHandler _myRadiantListener.FileCreated, AddressOf MyRadiantListener_FileCreated
                    _myRadiantListener.Stop()
                End If
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred stopping the radiant file listener. Exception: {0}", ex.ToString)
        End Try
    End Sub

    Private Sub MyRadiantListener_FileCreated(ByVal sender As Object, ByVal args As FileSystemEventArgs)
        ' Each new export file triggers a full poll marked as new data, not a wait for the timer.
        ' The watcher's thread has the machine's culture; the poll runs in the core's, as PollData sets it.
        System.Threading.Thread.CurrentThread.CurrentCulture = RENVATEC.Utilities.General.CreateCulture("en-AU")
        ' Passing False as the useUserOverride argument means regional overrides set on the
        ' machine do not change this culture's formats.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-AU", False)
        DoPollData(PollReasonType.NewDataAvailable)
    End Sub

    Private Sub ProcessPOSixml(ByVal importConfiguration As POSixmlImportConfiguration)
        Try
            SetStatus("Processing...")

            ' A new POSixml importer is built on every call.
            importConfiguration.Import = New POSixmlImport()
            importConfiguration.Import.ProcessExportXmlFiles()

        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessEvralin(ByVal importConfiguration As EvralinImportConfiguration)
        ' The entity id is read before the Try, so an exception from GetEntityId reaches the
        ' caller instead of LogStatus.
        Dim localEntityId = GetEntityId()
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New EvralinPOS
            importConfiguration.Import.DataProcess(localEntityId)

        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessRPOS(ByVal importConfiguration As RPOSImportConfiguration)
        Try
            SetStatus("Processing...")
            ' A new RPOS importer is built on every call.
            importConfiguration.Import = New RadiantRPOS
            importConfiguration.Import.ProcessData()
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Function ProcessZKFingerprintsTA(ByVal importConfiguration As ZKFingerprintConfiguration) As Boolean
        Try
            If importConfiguration.Fingerprint Is Nothing Then
                ' The fingerprint device client is built once with the configured IP and port,
                ' then reused.
                importConfiguration.Fingerprint = New zkFingerPrint(EntityID, LiveLinkConfiguration.ZKFingerprintIP, LiveLinkConfiguration.ZKFingerprintPort, 1)
            End If
            ' A failed request is reported through LogStatus and does not throw. No
            ' "Processing..." status is set here, but Finally still clears the status.
            If Not importConfiguration.Fingerprint.ExecuteRequest(zkFingerPrint.RequestType.RetrieveTA) Then
                LogStatus("Error", "Failed to process ZK Fingerprint Time And Attendance")
            End If
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Function

    Private Sub ProcessTimePunchImport(ByVal importConfiguration As TimePunchImportConfiguration)
        ' As in ProcessEvralin, GetEntityId runs outside the Try.
        Dim localEntityId = GetEntityId()
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New TimePunchImportPOS
            importConfiguration.Import.DataProcess(localEntityId)

        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessSUSImport(ByVal importConfiguration As SUSImportConfiguration)
        Dim localEntityId = GetEntityId()
        Try
            ' Unlike most routines, no "Processing..." status is set here, although Finally clears
            ' it.
            importConfiguration.Import = New SUSPOS
            importConfiguration.Import.DataProcess(localEntityId)

        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessTrafficData(ByVal importConfiguration As AlertSystemsTrafficDataConfiguration)
        Dim localEntityId = GetEntityId()
        Try

            ' A web service client is built on every call with the configured URL and proxy, then
            ' handed to the file processor along with the current LiveLink id and session key.
            Dim liveLinkSvc As New LiveLinkWebService
            liveLinkSvc.Url = LiveLinkConfiguration.WebService_URL
            LoadProxy(liveLinkSvc)

            importConfiguration.FileProcessor = New AlertSystemsFileProcessor(_liveLinkID, _sessionKey, localEntityId, liveLinkSvc)
            importConfiguration.FileProcessor.ProcessTrafficDataFiles()

        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus(String.Empty)
        End Try
    End Sub

    Private Sub ProcessArtsImport(ByVal importConfiguration As ArtsImportConfiguration)
        ' GetEntityID is called outside the Try, so a failure there is not logged here.
        Dim localEntityID = GetEntityID()
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New ArtsPosImport()
            importConfiguration.Import.ProcessExportXmlFiles(localEntityID)
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessGaap(ByVal importConfiguration As GaapConfiguration)
        Try
            ' The importer is rebuilt from the configuration's connection string and service-type
            ' mapping on every call, and Finally clears it.
            importConfiguration.Import = New Gaap(GetEntityId, importConfiguration.ConnectionString, importConfiguration.ServiceTypeMapping)

            Dim lastProcessedDate As String = Gaap.GetLastDateFromStoreInfo
            ' An empty last date means nothing is imported, and the run is reported as an error.
            If lastProcessedDate <> String.Empty Then

                Dim toDate As DateTime = DateTime.Now
                ' daysToCheck is the gap since the last processed date, capped at
                ' PreviousDaysToCheck and raised to at least PreviousDaysToIncludeInProcess. With
                ' 3 and 1 as those settings: a 20-day gap gives 3, a 2-day gap gives 2, and a
                ' same-day gap gives 1. CDate parses the stored string using the thread's current
                ' culture.
                Dim daysToCheck As Integer = Math.Max(Math.Min(DateDiff(DateInterval.Day, CDate(lastProcessedDate).Date, toDate.Date), importConfiguration.PreviousDaysToCheck), importConfiguration.PreviousDaysToIncludeInProcess)

                SetStatus("Importing ...")
                For d As Integer = 0 To daysToCheck
                    Application.DoEvents()

                    ' d - daysToCheck runs from -daysToCheck up to 0, so days are processed oldest
                    ' first and end on today. Each date keeps the current time of day.
                    Dim dateToProcess As DateTime = toDate.AddDays(d - daysToCheck)
                    LogStatus("", "GAAP processing " & dateToProcess.ToString("dd-MMM-yyyy"))
                    ResetLastTimerPollElapsed()
                    importConfiguration.Import.Process(dateToProcess)

                    ' CancelFlag is checked only after a day finishes, so the day in progress
                    ' always completes before the loop stops.
                    If CancelFlag Then
                        LogStatus("", String.Format("User cancelled processing"))
                        Exit For
                    End If
                Next
            Else
                LogStatus("Error", "Unable to retrieve latest processed date")
            End If

        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            importConfiguration.Import = Nothing
            importConfiguration.SetStatusMessage("")
            SetStatus("")
        End Try
    End Sub

    Private Function ProcessServiceReport(importConfiguration As ServiceReportConfiguration) As Boolean
        Try
            ' The result is reported only through LogStatus, as an "Info" or "Error" entry.
            If ServiceReport.GetServiceTimes(EntityID) Then
                LogStatus("Info", "Speed of service report processed")
            Else
                LogStatus("Error", "Speed of service report failed")
            End If
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        End Try
    End Function

    Private Sub ProcessPosCommon()
        Dim localEntityId = GetEntityId()
        Try
            SetStatus("Processing...")
            ' This uses the shared _posCommon object and takes no configuration argument.
            _posCommon.ProcessData(localEntityId)
        Catch ex As Exception
            LogStatus("Error", ex.ToString)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub PosStatusChangedHandler(sender As Object, e As Progress)
        ' The Progress message's Key is passed as the status type and its Value as the message
        ' text.
        LogStatus.Invoke(e.StatusMsg.Key, e.StatusMsg.Value)
    End Sub

    Private Sub ResetTimerPollElapsedHandler(sender As Object, e As EventArgs)
        ' This adapts the event signature so events can call ResetLastTimerPollElapsed.
        ResetLastTimerPollElapsed()
    End Sub

#Region "List stores"

    ''' <summary>
    ''' The function returns Nothing in several cases: no session key after the lease, zero records,
    ''' a response other than Success, or any exception. A list is returned only when rows were
    ''' received, so callers must handle Nothing.
    ''' </summary>
    Private Function GetStoreList() As List(Of EntityListItem)
        Dim storeList As List(Of EntityListItem) = Nothing
        Dim mySvc As New LiveLinkWebService
        Try

            mySvc.Url = LiveLinkConfiguration.WebService_URL
            LoadProxy(mySvc)

            GetLease(True)

            ' An empty conditional session key skips the request without logging anything.
            If _conditionalSessionKey <> String.Empty Then
                Dim response As Brinofen.POS.Common.eRetailer.LiveLinkResponse = mySvc.ListStores(_liveLinkID, _conditionalSessionKey) ' Updated Session key to support dth location sharing
                If response.ResponseCode = Brinofen.POS.Common.eRetailer.LiveLinkResponseCode.Success Then

                    ' Zero records returns Nothing rather than an empty list, and
                    ' SuccessfulCommunications is not called.
                    If response.RecordCount = 0 Then
                        Return Nothing
                    Else
                        storeList = New List(Of EntityListItem)
                        ' Each row needs EntityId and Entity columns. If the StoreList table is
                        ' absent, the loop fails and the general Catch below handles it.
                        For Each row As DataRow In response.ResponseData.Tables("StoreList").Rows
                            storeList.Add(New EntityListItem(row("EntityId"), row("Entity")))
                        Next
                        LogStatus.Invoke("", "Stores loaded")
                        SuccessfulCommunications()
                    End If
                Else
                    ' Non-success response codes are passed to ProcessResponse with False.
                    ProcessResponse(response, False)
                End If
            End If

        Catch ex As Net.WebException
            LogStatus.Invoke("Error", ex.Message)
            ' Only network failures trigger a communications back-off; other exceptions are logged
            ' and nothing else happens.
            BackOffCommunications(False, -1)

        Catch ex As Exception
            LogStatus.Invoke("Error", ex.Message)

        End Try
        Return storeList
    End Function

#End Region

End Class
