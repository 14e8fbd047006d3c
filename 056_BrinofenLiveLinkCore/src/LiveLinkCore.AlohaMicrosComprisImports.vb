' Drives point-of-sale imports for several register systems within LiveLinkCore. Each Process
' routine takes its import configuration, hands the work to a system-specific library, and reports
' through SetStatus, LogStatus and the configuration's status message. The Aloha path is the most
' involved: a file listener raises end-of-day events that set the shared _myAlohaPauseProcessing
' flag and kill running Grind processes, while ProcessAloha runs Grind, clears a header byte in
' each DBF table and imports the data folders day by day, checking that flag between steps. The
' Micros path walks from a start date to the latest closed check and sums per-day counters
' returned by reference. The Compris update and poll-file routines request a lease first and pass
' the shared _liveLinkID and _sessionKey to their helpers.
#Region " Imports "

Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.AspNet.SignalR.Client
Imports Microsoft.VisualBasic.ApplicationServices
Imports Brinofen.Configuration
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.LiveLink.Interface
Imports Brinofen.LiveLink.Managers
Imports Brinofen.POS.Aloha
Imports Brinofen.POS.Common
Imports Brinofen.POS.Micros
Imports Brinofen.POS.Panasonic
Imports Brinofen.POS.Evralin
Imports Brinofen.POS.TimePunchImport
Imports Brinofen.TrafficData.AlertSystems
Imports Brinofen.POS.ARTS

#End Region


Partial Public Class LiveLinkCore
    Implements ILiveLinkCore

#Region " Private Members "

#End Region


#Region " Private Methods "

    ''' <summary>
    ''' Writes a zero byte at offset 28 of the given file, opened for exclusive write so that
    ''' another process holding the file makes the attempt fail. Up to three attempts are made, and
    ''' a failure in open, seek, write or close counts as a failed attempt. A 5 s sleep follows
    ''' every failed attempt including the last, so a file that never opens costs about 15 seconds.
    ''' Errors never reach the caller.
    ''' </summary>
    Private Sub StripIndexBit(ByVal FileName As String)
        Try
            Dim Counter As Integer = 1
            Dim ioStream As FileStream
            Dim Failed As Boolean
            Do
                Failed = False
                Try
                    ioStream = File.Open(FileName, FileMode.Open, FileAccess.Write, FileShare.None)
                    ioStream.Seek(28, SeekOrigin.Begin)
                    ioStream.WriteByte(0)
                Catch ex As Exception
                    Failed = True
                Finally
                    Try
                        ' If File.Open threw on the first attempt, ioStream is still Nothing and
                        ' Close throws; that is caught here and keeps the attempt marked as
                        ' failed.
                        ioStream.Close()
                    Catch ex As Exception
                        Failed = True
                    End Try
                End Try
                If (Not Failed) Then
                    Exit Do
                End If
                Thread.Sleep(5000)

                Counter += 1
            Loop Until Counter > 3

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Clears the byte in each of the eleven listed DBF tables of one data folder, in a fixed
    ''' order. Because StripIndexBit swallows its own errors, each table is tried regardless of how
    ''' the previous one went. A missing table only adds its retry delay.
    ''' </summary>
    Private Sub RemoveIndexBitFromDBFs(ByVal Folder As String)
        Try
            StripIndexBit(Path.Combine(Folder, "TDR.DBF"))
            StripIndexBit(Path.Combine(Folder, "RSN.DBF"))
            StripIndexBit(Path.Combine(Folder, "GNDBREAK.DBF"))
            StripIndexBit(Path.Combine(Folder, "EMP.DBF"))
            StripIndexBit(Path.Combine(Folder, "ITM.DBF"))
            StripIndexBit(Path.Combine(Folder, "CMP.DBF"))
            StripIndexBit(Path.Combine(Folder, "PRO.DBF"))
            StripIndexBit(Path.Combine(Folder, "ADJTIME.DBF"))
            StripIndexBit(Path.Combine(Folder, "GNDITEM.DBF"))
            StripIndexBit(Path.Combine(Folder, "CAT.DBF"))
            StripIndexBit(Path.Combine(Folder, "GNDDEPST.DBF"))
        Catch exception As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates the Aloha listener once and reuses it on later calls, while Start is invoked on
    ''' every call while Aloha is enabled. Failures are written to the event log instead of
    ''' propagating.
    ''' </summary>
    Private Sub StartAlohaListener()
        Try
            If LiveLinkConfiguration.AlohaEnabled Then
                If _myAlohaListener Is Nothing Then _myAlohaListener = New AlohaListener
                Call _myAlohaListener.Start()
            End If
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred starting the aloha file listener. Exception: {0}", ex.ToString)
        End Try
    End Sub

    Private Sub StopAlohaListener()
        Try
            ' Stop only runs when Aloha is enabled and a listener has been created, so calling
            ' this before StartAlohaListener does nothing.
            If LiveLinkConfiguration.AlohaEnabled AndAlso Not _myAlohaListener Is Nothing Then Call _myAlohaListener.Stop()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception occurred stopping the aloha file listener. Exception: {0}", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps _myAlohaPauseProcessing in step with the Aloha end-of-day cycle; ProcessAloha and
    ''' AlohaGrind read the flag between steps. On EodStarted, any running Grind processes are
    ''' killed without waiting, provided an Aloha configuration is registered. Event values with no
    ''' Case here leave the flag unchanged.
    ''' </summary>
    Private Sub MyAlohaListener_OnEvent(ByVal listenerEvent As AlohaListenerEvent) Handles _myAlohaListener.OnEvent
        Select Case listenerEvent
            Case AlohaListenerEvent.EodStarted
                _myAlohaPauseProcessing = True
                If _importConfigurationList.ContainsKey(LiveLinkImportType.Aloha) Then
                    Dim importConfiguration = CType(_importConfigurationList.Item(LiveLinkImportType.Aloha), AlohaConfiguration)
                    Call StopAlohaGrinding(importConfiguration, True)
                End If
                SetStatus("Processing paused - end of day started")

            Case AlohaListenerEvent.EodCompleted
                _myAlohaPauseProcessing = False
                SetStatus("Processing resumed - end of day completed")

            Case AlohaListenerEvent.None
                _myAlohaPauseProcessing = False
        End Select
    End Sub

    ''' <summary>
    ''' Makes sure no Grind process is left running. With force False it polls by the Grind
    ''' executable's file name every 100 ms until none remain or GrindProcessTimeout seconds pass,
    ''' then kills whatever is still running. With force True the wait loop ends at once and every
    ''' matching process is killed immediately, with no status messages. Kill errors are ignored per
    ''' process so one failure does not stop the rest.
    ''' </summary>
    Private Sub StopAlohaGrinding(ByVal importConfiguration As AlohaConfiguration, ByVal force As Boolean)
        If Not force Then
            importConfiguration.SetStatusMessage("Waiting for Grind process to complete")
        End If

        Dim Start As Date = Now
        Dim GrindProcesses = Process.GetProcessesByName(Path.GetFileNameWithoutExtension(importConfiguration.GrindExe))

        Do Until (force OrElse GrindProcesses.Length = 0) OrElse DateDiff(DateInterval.Second, Start, Now) >= importConfiguration.GrindProcessTimeout
            Thread.Sleep(100)
            GrindProcesses = Process.GetProcessesByName(Path.GetFileNameWithoutExtension(importConfiguration.GrindExe))
        Loop
        If GrindProcesses.Length > 0 Then
            If Not force Then
                LogStatus("", "Terminating locked Grind processes")
                importConfiguration.SetStatusMessage("Terminating locked Grind processes")
            End If
            For Each p In GrindProcesses
                Try
                    If p.Id > 0 Then
                        p.Kill()
                    End If
                Catch ex As Exception
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Imports Aloha data for the current day and a window of previous days. It reads the last
    ''' processed check from the store info table and optionally runs Grind on the live DATA folder.
    ''' For each day it substitutes the folder name for [DataDir] in the connection string and
    ''' import path, clears DBF header bytes, and imports with the V1 or V2 importer. Any exception
    ''' is logged, and Finally clears the status texts.
    ''' </summary>
    Private Sub ProcessAloha(ByVal importConfiguration As AlohaConfiguration)
        Try

            ' When the core is not running or processing is paused, the listener's current state
            ' is re-read and applied. A stale pause can therefore be cleared (None resumes) before
            ' the flag is checked below.
            If Not _isRunning OrElse _myAlohaPauseProcessing Then
                Dim alohaEvent = AlohaListener.GetCurrentListenerEvent
                MyAlohaListener_OnEvent(alohaEvent)
            End If

            Dim ConnectionString As String = LiveLinkConfiguration.OleDB_DB_Connect
            Dim DayConnectionString As String = ConnectionString

            Dim LatestClosedCheck As String = String.Empty
            Dim DoneToClosedCheck As String = String.Empty


            Dim SalesMainFields As String = GettbSalesMainFieldsForInsert(LiveLinkConfiguration.POSType)

            'Latest poll from the DB
            AlohaV1.GetDoneFromtbStoreInfo(LatestClosedCheck, DoneToClosedCheck)

            ' A pause can be raised while the store info is read; leaving here still runs Finally,
            ' which clears the status texts.
            If _myAlohaPauseProcessing Then Exit Sub
            If LatestClosedCheck <> String.Empty Then


                'LatestClosedCheck is on our file system, DoneToClosedCheck, is in the DB (this is the last day we processed)


                Dim LastClosedCheck As Date = Now


                'Calculate how many days have passed since the last imported day
                'Calculate how many days we need to process and grind
                Dim daysToGrind As Integer = CInt(Math.Max(Math.Min(DateDiff(DateInterval.Day, CDate(LatestClosedCheck).Date, LastClosedCheck.Date), importConfiguration.PreviousDaysToCheck), importConfiguration.PreviousDaysToIncludeInProcess))
                'For each date since the last imported date (VS: DoneToClosedCheck)
                'GRIND (VS: AlohaImport.ProcessAloha(...))
                'Insert into the DB
                If Not importConfiguration.SkipGrind Then
                    SetStatus("Grinding ...")
                    AlohaGrind(importConfiguration)
                End If

                SetStatus("Importing ...")
                ' The loop runs daysToGrind + 1 times. Each i below daysToGrind maps to the dated
                ' folder i - daysToGrind days before now, and the last pass uses the live DATA
                ' folder. Example: last check 5 days ago, PreviousDaysToCheck 3 and
                ' PreviousDaysToIncludeInProcess 1 give Max(Min(5, 3), 1) = 3, so the yyyyMMdd
                ' folders for 3, 2 and 1 days back are imported, then DATA.
                For i As Integer = 0 To daysToGrind

                    If _myAlohaPauseProcessing Then Exit Sub
                    ResetLastTimerPollElapsed()
                    Dim iDateToProcess As String
                    If i = daysToGrind Then
                        iDateToProcess = "DATA"
                    Else
                        iDateToProcess = Format(DateAdd(DateInterval.Day, i - daysToGrind, LastClosedCheck), "yyyyMMdd")
                    End If

                    ' DATA is skipped when SkipDataDirectory is set, while dated folders are
                    ' always considered. And does not short-circuit, so both sides are evaluated,
                    ' which has no side effect here.
                    If Not (iDateToProcess = "DATA" And importConfiguration.SkipDataDirectory) Then

                        DayConnectionString = ConnectionString.Replace("[DataDir]", iDateToProcess)
                        importConfiguration.ImportFilePath = importConfiguration.ImportFilePathTemplate.Replace("[DataDir]", iDateToProcess)

                        ' A day folder that does not exist is skipped silently, so gaps in the
                        ' archive do not stop the remaining days.
                        If Directory.Exists(importConfiguration.ImportFilePath) Then
                            LogStatus("", "Processing Grind data [" & iDateToProcess & "]")
                            importConfiguration.SetStatusMessage("Importing Grind information (" & iDateToProcess & ")")
                            RemoveIndexBitFromDBFs(importConfiguration.ImportFilePath)
                            ' Lets queued Windows messages run between the header rewrite and the
                            ' import, keeping the UI responsive during long runs.
                            Application.DoEvents()

                            ' The VER2 importer is built fresh for each day because its connection
                            ' string, import path and date name change per day. Any instance left
                            ' over from an earlier run is disposed first. Only this path checks
                            ' CancelFlag after a successful day.
                            If importConfiguration.Version = "VER2" Then
                                If importConfiguration.Import IsNot Nothing Then
                                    importConfiguration.Import.Dispose()
                                    importConfiguration.Import = Nothing
                                End If

                                importConfiguration.Import = New AlohaV2(DayConnectionString, CInt(EntityID), SalesMainFields, importConfiguration.ServiceType, importConfiguration.QuickServiceSOS, importConfiguration.TimeAttendanceEnabled, importConfiguration.ServiceTypeMapping, importConfiguration.ImportFilePath, iDateToProcess, importConfiguration.UseEmployeeThatClosedCheck)
                                importConfiguration.Import.Process()
                                importConfiguration.Import.Dispose()
                                importConfiguration.Import = Nothing


                                If CancelFlag Then
                                    LogStatus("", String.Format("User cancelled processing ({0})", iDateToProcess))
                                    Exit For
                                End If
                            Else
                                ' THIS IS THE MAIN BIT THAT DOES ALL THE WORK.
                                If Not (New AlohaV1).AlohaImportFile(DayConnectionString, EntityID, SalesMainFields, importConfiguration.ServiceType, importConfiguration.QuickServiceSOS) Then
                                    ' The V1 importer reports failure by returning False.
                                    ' CancelFlag tells a user cancel apart from an error, and in
                                    ' either case the remaining days are skipped.
                                    If Not CancelFlag Then
                                        LogStatus("Error", "An error occurred while processing (" & iDateToProcess & ")")
                                    Else
                                        LogStatus("", "User cancelled processing (" & iDateToProcess & ")")
                                    End If
                                    Exit For
                                End If
                            End If

                        End If
                    End If
                Next

            Else
                ' An empty value from GetDoneFromtbStoreInfo means the last processed day is
                ' unknown, so nothing is ground or imported.
                LogStatus("Error", "Unable to retrieve latest processed date")
            End If

        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            importConfiguration.SetStatusMessage("")
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the Grind executable once for one folder, by default DATA, passing it as the /DATE
    ''' argument. It refuses to start while paused. It first waits for, then kills, any earlier
    ''' Grind so two never run at once, and then waits up to GrindProcessTimeout seconds for the new
    ''' one.
    ''' </summary>
    Private Sub AlohaGrind(ByVal importConfiguration As AlohaConfiguration, Optional ByVal GrindFolder As String = "DATA")
        Try

            If _myAlohaPauseProcessing Then
                SetStatus("Grind processing aborted. Processing is paused")
                importConfiguration.SetStatusMessage("Grind process aborted")
                Exit Sub
            End If

            SetStatus("Get Aloha Data ...")

            StopAlohaGrinding(importConfiguration, False)
            Try
                importConfiguration.SetStatusMessage("Grinding " & GrindFolder)

                ' With Wait True and a timeout, Shell returns 0 when the process ended in time and
                ' its process ID otherwise. A non-zero result therefore means Grind is still
                ' running, and it is force-killed. Example: a timeout of 120 gives a wait of
                ' 120000 ms.
                If Shell(Chr(34) & importConfiguration.GrindExe & Chr(34) & " /DATE " & GrindFolder & " /NoWindow", AppWinStyle.MinimizedFocus, True, importConfiguration.GrindProcessTimeout * 1000) <> 0 Then
                    LogStatus("Error", "The Grind process did not automatically terminate")
                    StopAlohaGrinding(importConfiguration, True)
                Else
                    LogStatus("", "Grind process completed")
                    importConfiguration.SetStatusMessage("Grind process completed")
                End If

            Catch ex As Exception
                LogStatus("Error", "Unable to Grind data - " & ex.Message)
            End Try
        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' Imports Micros data one trading day at a time, from a start date up to the date of the
    ''' latest closed check, and adds each day's counters into totals logged at the end. Normally
    ''' only the latest day is imported. On the first poll of a new day, or when forced, the window
    ''' reaches back PreviousDaysToCheck days, but never earlier than DoNotProcessBefore.
    ''' </summary>
    Private Sub ProcessMicros(ByVal importConfiguration As MicrosConfiguration, Optional ByVal force As Boolean = False)
        Try
            Dim PreviousDaysToCheck As Integer = Math.Max(Math.Min(LiveLinkConfiguration.MicrosPreviousDaysToCheck, 14), 1)
            Dim ConnectionString As String = LiveLinkConfiguration.OleDB_DB_Connect
            Dim MicrosImportFilePath As String = LiveLinkConfiguration.MicrosImportFilePath
            Dim SalesMainFields As String = GettbSalesMainFieldsForInsert(LiveLinkConfiguration.POSType)

            Dim NoOfChecksProcessed As Integer
            Dim NoOfTimeRecordsProcessed As Integer = 0
            Dim TotalNoOfChecksProcessed As Integer = 0
            Dim TotalTimeRecordsProcessed As Integer = 0
            Dim NoOfNoSaleRecordsProcessed As Integer = 0
            Dim TotalNoSales As Integer = 0
            Dim controlInfoRecordsProcessed As Integer = 0
            Dim TotalControlInfoRecordsProcessed As Integer = 0

            ' If the latest check cannot be read, the exception reaches the outer Catch, which
            ' logs the error.
            Dim LatestClosedCheck As Date = GetLatestMicrosClosedCheck.Date
            Dim StartDate As Date


            ' Example: a latest check on day D with PreviousDaysToCheck 3 imports D-3 through D,
            ' which is four import calls; otherwise only D is imported.
            If (DateTime.Now.Day <> importConfiguration.LastPoll.Day) Or force Then
                LogStatus("", "Checking previous days for missing checks")
                ' If the latest check came back as Date.MinValue, subtracting a positive number of
                ' days here throws, and the outer Catch logs the error.
                StartDate = DateAdd(DateInterval.Day, -importConfiguration.PreviousDaysToCheck, LatestClosedCheck)
            Else
                StartDate = LatestClosedCheck
            End If

            If StartDate < importConfiguration.DoNotProcessBefore Then
                StartDate = importConfiguration.DoNotProcessBefore
            End If

            Dim i As Date = StartDate
            Do While i <= LatestClosedCheck
                LogStatus("", "Importing Micros data [" & Format(i, "yyyy-MM-dd") & "]")
                ' The counters are passed ByRef and overwritten by each day's import. Negative
                ' time, no-sale and control-info values signal an error for that data type; they
                ' are logged but not added to the totals.
                If Not MicrosImportData(i, CInt(EntityID), Brinofen.POS.Common.LiveLinkConfiguration.MicrosGatewayVersion, NoOfChecksProcessed, NoOfTimeRecordsProcessed, NoOfNoSaleRecordsProcessed, Brinofen.POS.Common.LiveLinkConfiguration.MicrosUseCheckDetailTax, controlInfoRecordsProcessed) Then

                    ' A failed day ends the loop, so later days in the window are not imported in
                    ' this run; its check and time counts are still logged and added.
                    If Not CancelFlag Then
                        LogStatus("Error", "An error occurred while importing")
                    Else
                        LogStatus("", "User cancelled processing")
                    End If

                    LogStatus("", "Number of checks processed: " & NoOfChecksProcessed)
                    If NoOfTimeRecordsProcessed > 0 Then
                        LogStatus("", "Time/attendance processed: " & NoOfTimeRecordsProcessed)
                        TotalTimeRecordsProcessed += NoOfTimeRecordsProcessed
                    ElseIf NoOfTimeRecordsProcessed < 0 Then
                        LogStatus("Error", "Error processing time/attendance data")
                    End If


                    TotalNoOfChecksProcessed += NoOfChecksProcessed
                    Exit Do
                Else

                    LogStatus("", "Number of checks processed: " & NoOfChecksProcessed)
                    If NoOfTimeRecordsProcessed > 0 Then
                        LogStatus("", "Time/attendance processed: " & NoOfTimeRecordsProcessed)
                        TotalTimeRecordsProcessed += NoOfTimeRecordsProcessed
                    ElseIf NoOfTimeRecordsProcessed < 0 Then
                        LogStatus("Error", "Error processing time/attendance data")
                    End If
                    If NoOfNoSaleRecordsProcessed > 0 Then
                        LogStatus("", "NoSales processed: " & NoOfNoSaleRecordsProcessed)
                        TotalNoSales += NoOfNoSaleRecordsProcessed
                    ElseIf NoOfNoSaleRecordsProcessed < 0 Then
                        LogStatus("Error", "Error processing NoSale data")
                    End If
                    If controlInfoRecordsProcessed > 0 Then
                        LogStatus("", "Control Infos processed: " & controlInfoRecordsProcessed)
                        TotalControlInfoRecordsProcessed += controlInfoRecordsProcessed
                    ElseIf controlInfoRecordsProcessed < 0 Then
                        LogStatus("Error", "Error processing Control Info data")
                    End If
                    ' The date only advances on success, and failure leaves the loop above, so the
                    ' loop cannot repeat a day forever.
                    i = DateAdd(DateInterval.Day, 1, i)
                    TotalNoOfChecksProcessed += NoOfChecksProcessed
                End If
            Loop

            LogStatus("", "Importing Micros data complete [" & TotalNoOfChecksProcessed & " check(s)]")
            If TotalTimeRecordsProcessed > 0 Then
                LogStatus("", "Importing T/A data complete [" & TotalTimeRecordsProcessed & " record(s)]")
            End If
            If TotalNoSales > 0 Then
                LogStatus("", "Importing NoSale data complete [" & TotalNoSales & " record(s)]")
            End If
            If TotalControlInfoRecordsProcessed > 0 Then
                LogStatus("", "Importing Control info data complete [" & TotalControlInfoRecordsProcessed & " record(s)]")

            End If
        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches to the Micros 3700 or 9700 importer by POSType, compared case-insensitively. The
    ''' 9700 importer receives no no-sale or control-info counters, so those ByRef values keep
    ''' whatever the caller passed in.
    ''' </summary>
    Private Function MicrosImportData(ByVal TradingDate As Date, ByVal storeEntityId As Integer, ByVal MicrosGatewayVersion As String, ByRef ChecksProcessed As Integer, ByRef TimeRecordsProcessed As Integer, ByRef NoSaleRecordsProcessed As Integer, ByVal MicrosUseCheckDetailTax As Boolean, ByRef controlInfoRecordsProcessed As Integer) As Boolean
        Dim posType As String = LiveLinkConfiguration.POSType
        Try
            Select Case posType.ToUpper

                Case "MICROS"
                    Return Brinofen.POS.Micros.Micros3700.Micros.Micros3700_ImportData(TradingDate, storeEntityId, MicrosGatewayVersion, ChecksProcessed, TimeRecordsProcessed, NoSaleRecordsProcessed, MicrosUseCheckDetailTax, LiveLinkConfiguration.MicrosRevenueCentreFilter, controlInfoRecordsProcessed)

                Case "MICROS9700"
                    Return Brinofen.POS.Micros.Micros9700.Micros9700_ImportData(TradingDate, storeEntityId, MicrosGatewayVersion, ChecksProcessed, TimeRecordsProcessed, MicrosUseCheckDetailTax)
            End Select
            ' An unknown POS type returns False. Exceptions are logged and also yield False, so
            ' the caller logs them as an error or a cancel.
            Return False
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [MicrosImportData]  {0}{1}{1}{2}", ex.Message, vbCrLf, ex.StackTrace)
            LogStatus("Error", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the latest closed check from the importer that matches POSType. Exceptions are
    ''' rethrown with a bare Throw, which keeps the original stack trace for ProcessMicros to log.
    ''' </summary>
    Private Function GetLatestMicrosClosedCheck() As Date
        Dim posType As String = LiveLinkConfiguration.POSType
        Try
            Select Case posType.ToUpper
                Case "MICROS"
                    Return Brinofen.POS.Micros.Micros3700.Micros.Micros3700_GetLatestClosedCheck(LiveLinkConfiguration.MicrosRevenueCentreFilter)
                Case "MICROS9700"
                    Return Brinofen.POS.Micros.Micros9700.Micros9700_GetLatestClosedCheck()
            End Select
        Catch ex As Exception
            Throw
        End Try
        ' Returning Nothing from a Date function gives Date.MinValue, for an unknown POS type.
        Return Nothing
    End Function

    ''' <summary>
    ''' Imports from the POSI source named by POSIConnectionString into the main database and writes
    ''' a summary with imported and skipped counts and elapsed seconds. There is no Catch here, so
    ''' errors propagate to the caller and ImportDatabase is then left assigned.
    ''' </summary>
    Private Sub ProcessPosi(ByVal importConfiguration As BRINOFEN.POS.POSI.POSIConfiguration)
        Dim dt = DateTime.Now
        importConfiguration.ImportDatabase = New BRINOFEN.POS.POSI.PosiDatabase(LiveLinkConfiguration.ConnectionString)
        importConfiguration.ImportDatabase.Import(LiveLinkConfiguration.POSIConnectionString)
        importConfiguration.SetStatusMessage("Finished. " & importConfiguration.ImportedCount & " records imported from " & Path.GetFileName(LiveLinkConfiguration.POSIConnectionString) & " in " & DateTime.Now.Subtract(dt).TotalSeconds & " seconds. " & vbCrLf & importConfiguration.SkippedCount & " records skipped.")
        importConfiguration.ImportDatabase = Nothing

    End Sub


    ''' <summary>
    ''' Gets the Compris importer for the configured variant from the loader, passing the main
    ''' connection string, the XML file path and DaysBeforeObsolete, then imports the XML and
    ''' disposes the importer. On failure the error goes to both the event log and the status log,
    ''' and any created importer is disposed and cleared.
    ''' </summary>
    Private Sub ProcessCompris(ByVal importConfiguration As Brinofen.POS.Compris.ComprisConfiguration)
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New Brinofen.POS.Compris.ComprisLoader(LiveLinkConfiguration.ComprisVariantType).LoadPos(LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.ComprisXMLFilePath, LiveLinkConfiguration.DaysBeforeObsolete)
            importConfiguration.Import.ImportXmlData()
            importConfiguration.Import.Dispose()
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [ProcessCompris]  {0}{1}{1}{2}", ex.Message, vbCrLf, ex.StackTrace)
            LogStatus("Error", ex.Message)
            If importConfiguration.Import IsNot Nothing Then
                importConfiguration.Import.Dispose()
                importConfiguration.Import = Nothing
            End If
        Finally
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' Fetches IXVEVIK totals through DCR for this entity and releases the import reference after
    ''' GetTotals. Errors go to both the event log and the status log.
    ''' </summary>
    Private Sub ProcessComprisIXVEVIK(ByVal importConfiguration As Brinofen.POS.Compris.ComprisIXVEVIKConfiguration)

        Try
            SetStatus("Processing IXVEVIK...")
            LogStatus("", "Retrieving IXVEVIK totals")
            importConfiguration.Import = New Brinofen.POS.Compris.MxCompris.Reports.DCR(CInt(EntityID))
            importConfiguration.Import.GetTotals()
            importConfiguration.Import = Nothing


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [ProcessComprisIXVEVIK]  {0}{1}{1}{2}", ex.Message, vbCrLf, ex.StackTrace)
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try

    End Sub

    ''' <summary>
    ''' Passed as the StatusUpdate callback in ProcessComprisIXVEVIKUpdates, so each message from
    ''' the update helper lands in the status log with an empty category.
    ''' </summary>
    Public Sub LogStatusUpdate(ByVal status As String)
        LogStatus("", status)
    End Sub

    Private Sub ProcessComprisIXVEVIKUpdates(ByVal importConfiguration As Brinofen.POS.Compris.ComprisIXVEVIKUpdatesConfiguration)

        Try
            SetStatus("IXVEVIK Updates...")
            ' The lease is requested before _liveLinkID and _sessionKey are read and handed to the
            ' update helper.
            GetLease(True)
            Dim updateStatus As New Brinofen.POS.Compris.MxCompris.Updates.StatusUpdate(AddressOf LogStatusUpdate)
            Brinofen.POS.Compris.MxCompris.Updates.Helper.Update(_liveLinkID, _sessionKey, CInt(EntityID), updateStatus)


        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [ProcessComprisIXVEVIKUpdates]  {0}{1}{1}{2}", ex.Message, vbCrLf, ex.StackTrace)
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try
    End Sub

    ''' <summary>
    ''' Processes the Transfers poll files, then the COGS ones, for this entity after taking a
    ''' lease. If Transfers throws, COGS is not processed in this run.
    ''' </summary>
    Private Sub ProcessComprisPollFiles(ByVal importConfiguration As Brinofen.POS.Compris.ComprisPollFilesConfiguration)
        Try
            SetStatus("Poll Files...")
            GetLease(True)

            Brinofen.POS.Compris.MxCompris.Reports.PollFiles.Process(_liveLinkID, _sessionKey, CInt(EntityID), Brinofen.POS.Compris.MxCompris.Reports.PollFileType.Transfers)
            Brinofen.POS.Compris.MxCompris.Reports.PollFiles.Process(_liveLinkID, _sessionKey, CInt(EntityID), Brinofen.POS.Compris.MxCompris.Reports.PollFileType.COGS)

        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "Exception: [ProcessComprisPollFiles]  {0}{1}{1}{2}", ex.Message, vbCrLf, ex.StackTrace)
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try
    End Sub

    Private Sub ProcessPanasonic(ByVal importConfiguration As PanasonicConfiguration)
        Try
            SetStatus("Processing...")
            ' The PAN7700 import takes no parameters here; any exception it raises is only written
            ' to the status log.
            PAN7700.PAN7700_ImportData()
        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            SetStatus("")
        End Try
    End Sub


    ''' <summary>
    ''' Builds the InTouch importer from LiveLinkConfiguration settings and this entity, runs it,
    ''' and copies LatestInTouchExport onto the configuration before releasing the importer
    ''' reference.
    ''' </summary>
    Private Sub ProcessIntouch(ByVal importConfiguration As Brinofen.POS.InTouch.IntouchConfiguration)
        Try
            SetStatus("Processing...")
            importConfiguration.Import = New Brinofen.POS.InTouch.Intouch(LiveLinkConfiguration.ConnectionString, LiveLinkConfiguration.IntouchExportExe, LiveLinkConfiguration.IntouchExportFilePath, CInt(EntityID), LiveLinkConfiguration.IntouchServiceTypeMappings, LiveLinkConfiguration.IntouchAutomatedExport, LiveLinkConfiguration.IntouchDrawerPullsEnabled, LiveLinkConfiguration.IntouchItemCodeField, LiveLinkConfiguration.IntouchItemDescriptionField, LiveLinkConfiguration.IntouchModifierCodeField, LiveLinkConfiguration.IntouchModifierDescriptionField, 30)
            importConfiguration.Import.Process()
            importConfiguration.LatestExport = importConfiguration.Import.LatestInTouchExport
            importConfiguration.Import = Nothing
        Catch ex As Exception
            LogStatus("Error", ex.Message)
        Finally
            'object variables are disposed by Intouch class
            SetStatus("")
        End Try
    End Sub


#End Region

End Class
