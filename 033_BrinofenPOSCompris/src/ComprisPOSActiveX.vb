' Provides an access-code-protected panel that drives a set of numbered POS terminals through a
' terminal object built from the constructor settings. Load fills a checked list with one row per
' terminal, and the SOD, EOD and Status buttons call the terminal object and write each reply into
' the row whose index is the terminal number minus one. The buttons start disabled and are only
' enabled once the stored access code is typed in; the date timer disables them again two minutes
' later. Each send locks the whole form and unlocks it in a Finally block, and exceptions are
' logged rather than thrown.
#Region " Imports "
Imports Brinofen.POS.Common
#End Region

Public Class ComprisPOSActiveX

#Region " Properties "

    ''' <summary>
    ''' Holds the terminal count and performs every status, SOD, EOD and open-order call; each
    ''' handler reads it, so it must exist before Load runs.
    ''' </summary>
    Private ComprisTerminal As ComprisActiveX
    Private AccessCode As String
    ''' <summary>
    ''' Time the access code was last accepted, or DateTime.MinValue when the buttons are locked;
    ''' the timer compares it against the current time.
    ''' </summary>
    Private AccessCodeTimeout As DateTime = DateTime.MinValue
    Private LogoImage As String
    ''' <summary>
    ''' Expected as "R,G,B", for example "255,128,0", which Load turns into Color.FromArgb(255, 128,
    ''' 0).
    ''' </summary>
    Private LogoColor As String

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Builds only the controls, leaving the terminal object and settings unset.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the access code and logo settings, then creates the terminal object with the two key
    ''' values narrowed to Short, so values outside the Short range make CShort throw before any
    ''' control exists.
    ''' </summary>
    Sub New(ByVal MeKeySOD As Integer, ByVal MeKeyEOD As Integer, ByVal AccessCode As String, ByVal ScriptPreSOD As String, ByVal ScriptPostSOD As String, ByVal ScriptPreEOD As String, ByVal ScriptPostEOD As String, ByVal RegisterCount As Integer, ByVal LogoImage As String, ByVal LogoColor As String)

        'Create the Compris object
        Me.AccessCode = AccessCode
        Me.LogoImage = LogoImage
        Me.LogoColor = LogoColor
        ComprisTerminal = New ComprisActiveX(CShort(MeKeySOD), CShort(MeKeyEOD), ScriptPreSOD, ScriptPostSOD, ScriptPreEOD, ScriptPostEOD, RegisterCount)

        'Initialize all UI Control
        InitializeComponent()

        ' Must follow InitializeComponent because the buttons it disables are created there.
        DisableForm()

    End Sub

#End Region

#Region " Form Events "

    Private Sub ComprisPOSActiveX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LabelCopyright.Text = Chr(169) & "ObleTia Pty Ltd 2000-2006"
        LabelDate.Text = Date.Now.ToString("dd-MMM-yyyy HH:mm:ss")

        LogEvent("Compris ActiveX Control Loaded", EventLogEntryType.Information, 0)

        ' Any error in the logo setup is only logged, so a bad image path also skips the colour
        ' step that follows it in the same Try.
        Dim i As Integer
        Dim lvItem As ListViewItem
        Try
            'Setup logo
            If LogoImage <> String.Empty Then
                LabelObleTia.Image = Image.FromFile(LogoImage)
            End If
            If LogoColor <> String.Empty Then
                Dim values As String() = LogoColor.Split(","c)
                ' A value without exactly three parts is ignored; a non-numeric part or one
                ' outside 0–255 throws and is logged.
                If values.Length = 3 Then
                    LabelObleTia.BackColor = Color.FromArgb(CInt(values(0)), CInt(values(1)), CInt(values(2)))
                End If
            End If

        Catch ex As Exception
            LogEvent("Exception: [ComprisPOSActiveX_Load] - " & ex.Message, EventLogEntryType.Error, 0)
        End Try

        'Get the terminals
        For i = 1 To ComprisTerminal.Terminals
            lvItem = New ListViewItem(New String() {Format(i, "00"), "N/A"}, 0)
            lvItem.Tag = Format(i, "00")
            ListViewTerminals.Items.Add(lvItem)
            ' Every terminal starts checked, so all of them are queried and checked for EOD until
            ' the user unticks one.
            ListViewTerminals.Items.Item(i - 1).Checked = True
        Next

    End Sub

#End Region

#Region " Methods "

    Private Sub DisableForm()

        'Disable buttons
        ButtonEOD.Enabled = False
        ButtonSOD.Enabled = False
        ButtonStatus.Enabled = False

    End Sub

    Private Sub EnableForm()

        'Enable buttons
        ButtonEOD.Enabled = True
        ButtonSOD.Enabled = True
        ButtonStatus.Enabled = True

    End Sub

    ''' <summary>
    ''' Only checked rows are queried; unchecked rows are reset to "N/A", and a failure on one row
    ''' is logged without stopping the others.
    ''' </summary>
    Private Function GetTerminalsStatus() As Boolean

        Dim i As Integer

        For i = 1 To ListViewTerminals.Items.Count
            Try
                'Has to be checked for testing
                If ListViewTerminals.Items.Item(i - 1).Checked Then
                    If Not ComprisTerminal.GetTerminalStatus(CShort(i)) Then
                        ListViewTerminals.Items.Item(i - 1).SubItems(1).Text = "FAILED"
                        ListViewTerminals.Items.Item(i - 1).BackColor = Color.Pink
                    Else
                        ListViewTerminals.Items.Item(i - 1).SubItems(1).Text = "OK"
                        ListViewTerminals.Items.Item(i - 1).BackColor = SystemColors.Window
                    End If
                Else
                    ListViewTerminals.Items.Item(i - 1).SubItems(1).Text = "N/A"
                    ListViewTerminals.Items.Item(i - 1).BackColor = SystemColors.Window
                End If
            Catch ex As Exception
                LogEvent("Exception:[GetTerminalStatus] - " & ex.ToString, EventLogEntryType.Error, 0)
            End Try
        Next

    End Function

    Private Function CheckOpen() As Boolean

        Dim i As Integer
        ' One timestamp is taken up front so every terminal is asked about the same moment.
        Dim ReportDate As Date = Date.Now

        ' Unlike the status check, both closed and unchecked rows are shown in pink here.
        For i = 1 To ComprisTerminal.Terminals
            Try
                If ListViewTerminals.Items.Item(i - 1).Checked Then
                    If ComprisTerminal.CheckOpen(CShort(i), ReportDate) Then
                        ListViewTerminals.Items.Item(i - 1).SubItems(1).Text = "OPEN"
                        ListViewTerminals.Items.Item(i - 1).BackColor = Color.LightGreen
                    Else
                        ListViewTerminals.Items.Item(i - 1).SubItems(1).Text = "CLOSED"
                        ListViewTerminals.Items.Item(i - 1).BackColor = Color.Pink
                    End If
                Else
                    ListViewTerminals.Items.Item(i - 1).SubItems(1).Text = "N/A"
                    ListViewTerminals.Items.Item(i - 1).BackColor = Color.Pink
                End If
            Catch ex As Exception
                LogEvent("Exception:[CheckOpen] - " & ex.ToString, EventLogEntryType.Error, 0)
            End Try
        Next

    End Function

#End Region

#Region " Event Handlers "

    Private Sub ButtonSOD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSOD.Click

        Dim Index As Integer = 0
        Try
            LogEvent("Sending SOD from ActiveX Control", EventLogEntryType.Information, 0)

            'Disable form
            Me.Enabled = False
            LabelStatus.Text = "Sending"

            'Send message
            Dim terminalStatuses As Object() = Nothing
            ' The call is expected to fill the array with one status per terminal, and only the
            ' Success case reads it.
            Select Case ComprisTerminal.SendOpen(terminalStatuses)

                Case ComprisStatusSOD.Success
                    If terminalStatuses Is Nothing Then
                        MessageBox.Show("Failed to send SOD message", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Dim TerminalStatus As Integer
                    ' Statuses are matched to rows by position, regardless of whether a row is
                    ' checked; entries beyond the terminal count are skipped while Index keeps
                    ' counting, so with 3 terminals and statuses {0, 5, 0, 0} rows 1 and 3 show
                    ' "SOD", row 2 shows "FAILED" and the fourth entry is ignored.
                    For Each TerminalStatus In terminalStatuses
                        If Index < ComprisTerminal.Terminals Then
                            If TerminalStatus = 0 Then
                                ListViewTerminals.Items.Item(Index).SubItems(1).Text = "SOD"
                                ListViewTerminals.Items.Item(Index).BackColor = SystemColors.Window
                            Else
                                ListViewTerminals.Items.Item(Index).SubItems(1).Text = "FAILED"
                                ListViewTerminals.Items.Item(Index).BackColor = Color.Pink
                            End If
                        End If
                        Index += 1
                    Next

                Case ComprisStatusSOD.DayAlreadyOpen
                    MessageBox.Show("Failed to send SOD message. Day is already open!", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case ComprisStatusSOD.NoResponse
                    MessageBox.Show("Failed to send SOD message. Got failure response.", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case ComprisStatusSOD.Exception
                    MessageBox.Show("Failed to send SOD message. Got an exception!", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case Else
                    MessageBox.Show("Failed to send SOD message.", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select

        Catch ex As Exception
            LogEvent("Exception:[ButtonSOD_Click] - " & ex.ToString, EventLogEntryType.Error, 0)
        Finally
            'Enable the form
            Me.Enabled = True
            LabelStatus.Text = ""
        End Try

    End Sub

    Private Sub ButtonEOD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEOD.Click

        Dim Index As Integer = 0
        Try
            LogEvent("Sending EOD from ActiveX Control", EventLogEntryType.Information, 0)

            'Disable form
            Me.Enabled = False
            LabelStatus.Text = "Sending"

            'Check if terminals are online
            Dim i As Integer
            ' Every checked terminal must answer before EOD is sent; the first one that does not
            ' is named in the message and the click ends there, while unchecked terminals are not
            ' asked.
            For i = 1 To ComprisTerminal.Terminals
                If ListViewTerminals.Items.Item(i - 1).Checked Then
                    If Not ComprisTerminal.GetTerminalStatus(CShort(i)) Then
                        MessageBox.Show("Can not send EOD. Terminal #" & i & " is offline", "ObleTia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                End If
            Next


            'Check if there are open orders, if so do not send EOD
            If ComprisTerminal.CheckOpenOrders Then
                MessageBox.Show("Can not send EOD. There are currently open orders", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If


            'Send message
            Dim terminalStatuses As Object() = Nothing
            Select Case ComprisTerminal.SendClose(terminalStatuses)

                Case ComprisStatusEOD.Success
                    If terminalStatuses Is Nothing Then
                        MessageBox.Show("Failed to send EOD message", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        Index = 0
                        Dim TerminalStatus As Integer
                        ' Same positional mapping as for SOD: a zero status marks the row "EOD",
                        ' any other value "FAILED", and statuses past the terminal count are
                        ' ignored.
                        For Each TerminalStatus In terminalStatuses
                            If Index < ComprisTerminal.Terminals Then
                                If TerminalStatus = 0 Then
                                    ListViewTerminals.Items.Item(Index).SubItems(1).Text = "EOD"
                                    ListViewTerminals.Items.Item(Index).BackColor = SystemColors.Window
                                Else
                                    ListViewTerminals.Items.Item(Index).SubItems(1).Text = "FAILED"
                                    ListViewTerminals.Items.Item(Index).BackColor = Color.Pink
                                End If
                            End If
                            Index += 1
                        Next
                    End If

                Case ComprisStatusEOD.NoResponse
                    MessageBox.Show("Failed to send EOD message. Got a failure response.", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case ComprisStatusEOD.Exception
                    MessageBox.Show("Failed to send EOD message. Got an exception!", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case Else
                    MessageBox.Show("Failed to send EOD message", "Obletia - Compris", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select

        Catch ex As Exception
            LogEvent("Exception:[ButtonEOD_Click] - " & ex.ToString, EventLogEntryType.Error, 0)
        Finally
            'Enable form
            Me.Enabled = True
            LabelStatus.Text = ""
        End Try

    End Sub

    Private Sub ButtonStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStatus.Click

        ' Locking and unlocking mirror the SOD and EOD handlers, so the whole status refresh runs
        ' with the form disabled.
        Dim ReportDate As Date = Date.Now
        Try

            'Disable Window
            Me.Enabled = False
            LabelStatus.Text = "Sending"

            'Check terminals status
            GetTerminalsStatus()

        Catch ex As Exception
            LogEvent("Exception:[ButtonStatus_Click] - " & ex.ToString, EventLogEntryType.Error, 0)
        Finally
            'Enable window
            Me.Enabled = True
            LabelStatus.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the clock and enforces the unlock window, so how late the lock happens depends on
    ''' the timer interval.
    ''' </summary>
    Private Sub TimerDate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDate.Tick

        LabelDate.Text = Date.Now.ToString("dd-MMM-yyyy HH:mm:ss")

        'Verify access code enough time has lapsed
        If AccessCodeTimeout <> DateTime.MinValue Then
            ' An unlock at 10:00:00 stays active until the first tick after 10:02:00, which
            ' disables the buttons and clears the time so later ticks skip this check.
            If AccessCodeTimeout.AddMinutes(2) < DateTime.Now Then
                DisableForm()
                AccessCodeTimeout = DateTime.MinValue
            End If
        End If

    End Sub

    Private Sub ButtonAccessCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAccessCode.Click

        ' A wrong entry re-locks the buttons at once even inside an active unlock window, and the
        ' box is cleared in both branches so the code does not remain visible.
        If (TextBoxCode.Text = AccessCode) Then
            LogEvent(EventLogEntryType.Information, "Valid access code entered. Enabling Compris ActiveX control")
            EnableForm()
            ' Restarts the two-minute window from now, so entering the code again extends an
            ' active unlock.
            AccessCodeTimeout = DateTime.Now
            TextBoxCode.Text = String.Empty
        Else
            LogEvent(EventLogEntryType.Warning, "Invalid access code entered. Not enabling Compris ActiveX control")
            DisableForm()
            AccessCodeTimeout = DateTime.MinValue
            TextBoxCode.Text = String.Empty
        End If

    End Sub

#End Region

End Class
