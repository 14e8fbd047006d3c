Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Brinofen.LiveLink.Interface
Imports Brinofen.POS.Compris
Imports Brinofen.POS.Uniwell
Imports Xunit

Namespace LiveLinkInterface

    ''' <summary>
    ''' What the core's poll loop (056 DoPollData, RunImport, ForceImport, Start) reads from and
    ''' writes to an import configuration, through the Uniwell one built from the running settings.
    ''' </summary>
    Public Class ImportConfigurationTests

        ''' <summary>
        ''' Each test sets named settings inside a RunningConfig Using block and builds a
        ''' UniwellConfiguration or ComprisActiveXFormConfiguration. It reads that object through
        ''' the interface the core's loop uses: the Enabled and GatewayEnabled switches,
        ''' FirstPollComplete, LastPoll and PollInterval for scheduling, the status and process-date
        ''' events, and the form's Enabled, AutoShow and FormType. The last test starts the Compris
        ''' window with LoadForm and shuts it down through its own thread.
        ''' </summary>
        <Fact>
        Public Sub TheGatewaySwitchLeavesTheImportEnabled()
            ' Arguments alternate between a setting name and its value.
            Using New RunningConfig("UniwellEnabled", "true", "UniwellGatewayEnabled", "false")
                Dim import As ILiveLinkImportConfiguration = New UniwellConfiguration()
                ' Enabled registers and starts the import; the loop polls it only while GatewayEnabled.
                Assert.True(import.Enabled)
                Assert.False(import.GatewayEnabled)
                ' ToggleImportEnabled switches the gateway alone.
                import.GatewayEnabled = True
                Assert.True(import.GatewayEnabled)
                import.GatewayEnabled = False
                Assert.False(import.GatewayEnabled)
                Assert.True(import.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub AFreshImportIsDueThenWaitsItsIntervalFromTheRecordedPoll()
            Using New RunningConfig("UniwellEnabled", "true", "UniwellGatewayEnabled", "true", "UniwellPollInterval", "15")
                Dim import As ILiveLinkImportConfiguration = New UniwellConfiguration()
                ' The loop runs an import whose first poll is not complete, whatever its interval.
                Assert.False(import.FirstPollComplete)
                ' Before any poll, LastPoll is Date.MinValue.
                Assert.Equal(Date.MinValue, import.LastPoll)
                ' RunImport records the poll; the loop then skips the import until LastPoll plus PollInterval.
                Dim polled As Date = Date.Now
                import.FirstPollComplete = True
                import.LastPoll = polled
                Assert.True(import.FirstPollComplete)
                ' PollInterval is in minutes: a poll recorded at 12:00 with an interval of 15 next
                ' falls due at 12:15.
                Assert.Equal(polled.AddMinutes(15), import.LastPoll.AddMinutes(import.PollInterval))
            End Using
        End Sub

        <Fact>
        Public Sub StatusAndProcessDateReachTheirHandlersWithTheImportType()
            ' There is no RunningConfig here: the events carry the Uniwell type whatever the
            ' settings.
            Dim import As ILiveLinkImportConfiguration = New UniwellConfiguration()
            Dim status As ImportEventArgs = Nothing
            Dim processDate As ProcessDateEventArgs = Nothing
            ' The assertions read the captured args straight after the calls, so both events must
            ' be raised before SetStatusMessage and SetProcessDate return.
            AddHandler import.StatusMessageEvent, Sub(sender, args) status = args
            AddHandler import.ProcessDateUpdateEvent, Sub(sender, args) processDate = args

            import.SetStatusMessage("Importing record 1")
            import.SetProcessDate(#3/1/2020#)

            Assert.Equal(LiveLinkImportType.Uniwell, status.ImportType)
            Assert.Equal("Importing record 1", status.Message)
            Assert.Equal(LiveLinkImportType.Uniwell, processDate.ImportType)
            Assert.Equal(#3/1/2020#, processDate.ProcessDate)
        End Sub

    End Class

    ''' <summary>
    ''' The form list (056 FormConfigurationFactory keeps the enabled ones, the service loads the
    ''' AutoShow ones) through the Compris ActiveX window's configuration.
    ''' </summary>
    Public Class FormConfigurationTests

        <Fact>
        Public Sub TheComprisWindowIsListedWithBothSwitchesAndNotShownAtStart()
            Using New RunningConfig("ComprisEnabled", "true", "ComprisActiveAvailable", "true")
                Dim form As ILiveLinkFormConfiguration = New ComprisActiveXFormConfiguration()
                Assert.True(form.Enabled)
                Assert.False(form.AutoShow)
                Assert.Equal(LiveLinkFormType.ComprisActiveX, form.FormType)
            End Using
            ' Without ComprisActiveAvailable the form is not enabled, even with ComprisEnabled on.
            Using New RunningConfig("ComprisEnabled", "true")
                Assert.False(New ComprisActiveXFormConfiguration().Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub LoadFormRunsTheWindowOnAnStaThreadNamedAfterTheForm()
            Dim folder As String = Path.Combine(Path.GetTempPath(), "formconfig_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            ' A pos.cfg with POSCOUNT 2 and a CurDay path in the same temp folder, both passed in
            ' through the settings below.
            File.WriteAllText(Path.Combine(folder, "pos.cfg"), "POSCOUNT 2" & vbCrLf)
            Try
                Using New RunningConfig("ComprisEnabled", "true", "ComprisActiveAvailable", "true",
                                        "ComprisActiveConfigFile", Path.Combine(folder, "pos.cfg"), "ComprisActiveCurDayFile", Path.Combine(folder, "CurDay"))
                    Dim form As New ComprisActiveXFormConfiguration()
                    form.LoadForm(1, "Store", "", "")

                    ' ActiveX controls and Windows Forms need a single-threaded apartment thread.
                    Assert.Equal(ApartmentState.STA, form.FormThread.GetApartmentState())
                    Assert.Equal("ComprisActiveX", form.FormThread.Name)
                    Dim window As ComprisPOSActiveX = Nothing
                    ' The window appears asynchronously on the form thread. SpinUntil polls for up
                    ' to 20 seconds until the window is in OpenForms with a handle, which Invoke
                    ' below needs.
                    Assert.True(SpinWait.SpinUntil(Function()
                                                       window = Application.OpenForms.OfType(Of ComprisPOSActiveX)().FirstOrDefault()
                                                       Return window IsNot Nothing AndAlso window.IsHandleCreated
                                                   End Function, 20000))
                    ' Close must run on the window's own thread, so it is marshalled through
                    ' Invoke. Closing the window lets the form thread finish, and Join then waits
                    ' up to 20 seconds for that.
                    window.Invoke(Sub() window.Close())
                    Assert.True(form.FormThread.Join(20000))
                End Using
            Finally
                ' The recursive delete removes whatever the window wrote into the folder, and it
                ' runs even after a failure.
                Directory.Delete(folder, True)
            End Try
        End Sub

    End Class

End Namespace
