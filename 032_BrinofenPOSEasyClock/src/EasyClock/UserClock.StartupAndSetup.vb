' Builds the clock-in form, shrinks its layout to the enabled features, and handles punch
' validation results pushed back from a LiveLink SignalR hub. The constructor picks date and
' commit formats from the POS type, reads login and authentication modes from configuration, hides
' unused panels and loads the XML setup, user list and punch history. When the hub calls back with
' a validation, the result is unpacked and checked, and a manager override or early clock-in
' dialog is run if any rule failed. Only when that check passes is the punch inserted and the
' outcome shown. The lease fields (_uniqueID, _sessionKey) set at construction can be replaced at
' any time by the hub's lease broadcast and are passed to each new manager override dialog.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.AspNet.SignalR.Client
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.Labour
Imports Brinofen.BusinessObjects.LiveLink.Custom
Imports RENVATEC.Utilities
Imports Brinofen.POS.BusinessObjects
Imports Brinofen.POS.Common
Imports System.ComponentModel
Imports Brinofen.POS.Common.eRetailer
Imports System.Data

Namespace EasyClock
Partial Public Class UserClock
    Inherits System.Windows.Forms.Form

#Region "Class Scope Variables"

    'Login

    'Reset Timer
    Private _displayResetCounter As Integer = 0

    'Combobox data
    'JobCode
    Private _comboboxNoneOptionText As String = "<None>"

    'Last validation punches info
    'Punch Order
    Private _lastOrder As TimePunchOrder = TimePunchOrder.NotSet
    'Used to place a specific format on the date for matching in the database
    'Also used to determine is the punch is being actioned from an RENVATEC or thin client such as Pixelpoint or Micros device.
    'If the punch is actioned from a thin client device then the database stored CA12.TimeIn field has to be converted from UK style format
    'which is MM-dd-yyyy HH:MM:ss to conform to the format as presented by the DateTime NOW function.
    ''' <summary>
    ''' Passing False for useUserOverride keeps the Windows user's regional settings from changing
    ''' how dates are formatted.
    ''' </summary>
    Private ReadOnly _databaseCulture As System.Globalization.CultureInfo = RENVATEC.Utilities.General.CreateCulture("en-AU")
    'SQL command terminator.  Used to add a terminator to sql commands where required.
    'Micros and Pixelpoint sql commands don't work if a command terminator such as a ";" is added and carriage return.

    Private _currentShiftType As ShiftType = ShiftType.NotSet

    Private _userList As New BusinessUserList

    Private _selectedTabIndex As Integer = 0
#End Region

    ''' <summary>
    ''' Read from configuration on every access, so it reflects the current setting rather than a
    ''' value cached at startup.
    ''' </summary>
    Private ReadOnly Property EnableFingerprintReader As Boolean
        Get
            Return LiveLinkConfiguration.EnableFingerprintReader
        End Get
    End Property

    ''' <summary>
    ''' SignalR is started before InitializeComponent, so hub callbacks can arrive early;
    ''' TimeBanditValidationCallback marshals them to the UI thread. Layout changes below need the
    ''' designer controls, so they must follow InitializeComponent.
    ''' </summary>
    Public Sub New(ByVal entityID As Long, posType As String, ByVal useODBC As Boolean, uniqueID As String, sessionKey As String)
        _useODBC = useODBC
        _posType = posType
        _uniqueID = uniqueID
        _sessionKey = sessionKey

        IntialiseSignalRConnection()

        ' For example "MICROS" gives dates like 2024-01-31 09:05:00 and appends "; commit work; "
        ' to commands, while any other POS type gets 31-Jan-2024 09:05:00 and no terminator.
        Select Case _posType
            Case "MICROS", "PIXELPOINT"
                _dateFormat = "yyyy-MM-dd HH:mm:ss"
                _commitTran = "; commit work; "
            Case Else
                _dateFormat = "dd-MMM-yyyy HH:mm:ss"
                _commitTran = ""
        End Select

        InitializeComponent()

        Try
            ' Parsing ignores case; any failure, such as an unknown name or a missing value, falls
            ' back to user name login.
            _loginMethod = [Enum].Parse(GetType(LoginMethod), LiveLinkConfiguration.TimeClockLoginMethod, True)
        Catch ex As Exception
            _loginMethod = LoginMethod.UserName
        End Try

        Try
            ' Same pattern as the login method: an unparseable setting falls back to password
            ' authentication.
            _authenticationMethod = [Enum].Parse(GetType(AuthenticationMethod), LiveLinkConfiguration.TimeClockAuthenticationMethod, True)
        Catch ex As Exception
            _authenticationMethod = AuthenticationMethod.Password
        End Try

        If _authenticationMethod = AuthenticationMethod.PosID Then
            LabelPassword.Text = "ID Code"
        End If

        ' Running total of vertical space freed by hidden panels; later panels move up by this
        ' amount and the form shrinks by it at the end.
        Dim heightToRemove As Integer = 0

        ' The employee ID panel shows only for employee number login; otherwise the user login
        ' panel takes its place and everything below moves up by its height.
        If _loginMethod <> LoginMethod.EmployeeNumber Then
            PanelEmployeeID.Visible = False
            PanelUserLogin.Location = PanelEmployeeID.Location
            PanelUserPass.Height = PanelUserPass.Height - PanelEmployeeID.Height
            lbLine1.Location = New Point(lbLine1.Location.X, lbLine1.Location.Y - PanelEmployeeID.Height)
            heightToRemove += PanelEmployeeID.Height
        End If

        'Job Code
        If LiveLinkConfiguration.TimeClockJobCodeEnabled = False Then
            PanelJobCode.Visible = False
            heightToRemove += PanelJobCode.Height
        Else
            ' Job codes are shown, so the panel moves up by the height freed so far; e.g. a hidden
            ' 40-pixel employee ID panel moves it up 40.
            PanelJobCode.Location = New Point(PanelJobCode.Location.X, PanelJobCode.Location.Y - heightToRemove)
        End If

        'Job Role
        If LiveLinkConfiguration.TimeClockJobRoleEnabled = False And LiveLinkConfiguration.TimeClockJobsOnlyEnabled = False Then
            PanelJobRole.Visible = False
            heightToRemove += PanelJobRole.Height
        ElseIf LiveLinkConfiguration.TimeClockJobsOnlyEnabled = True Then
            LabelRole.Visible = False
            ComboBoxRole.Enabled = False
            ComboBoxRole.Visible = False
            PanelJobRole.Height = PanelJobRole.Height - 20
            PanelJobRole.Location = New Point(PanelJobRole.Location.X, PanelJobRole.Location.Y - heightToRemove)
            heightToRemove += 20
        Else
            PanelJobRole.Location = New Point(PanelJobRole.Location.X, PanelJobRole.Location.Y - heightToRemove)
        End If
        ' The start/end buttons sit below every panel above, so they move up by the full total;
        ' e.g. hidden panels of 40 and 50 pixels lift them 90.
        PanelStartEndButtons.Location = New Point(PanelStartEndButtons.Location.X, PanelStartEndButtons.Location.Y - heightToRemove)

        'Breaks
        If LiveLinkConfiguration.TimeClockBreaksEnabled = False Then
            PanelBreaks.Visible = False
            ' Rest/pause and messages move up only by the breaks panel height, not by the earlier
            ' total.
            PanelRestPause.Location = New Point(PanelRestPause.Location.X, PanelRestPause.Location.Y - PanelBreaks.Height)
            PanelMessages.Location = New Point(PanelMessages.Location.X, PanelMessages.Location.Y - PanelBreaks.Height)
            heightToRemove += PanelBreaks.Height
        End If

        'Rest/Pause
        If LiveLinkConfiguration.TimeClockRestPauseEnabled = False Then
            PanelRestPause.Visible = False
            PanelMessages.Location = New Point(PanelMessages.Location.X, PanelMessages.Location.Y - PanelRestPause.Height)
            heightToRemove += PanelRestPause.Height
        End If

        ' The form shrinks by everything freed and can't be resized smaller. A FormHeight from the
        ' setup file is applied later, and WinForms keeps the height at or above this minimum.
        Me.Size = New Size(Me.Size.Width, Me.Size.Height - heightToRemove)
        Me.MinimumSize = Me.Size

        _entityID = entityID
        SetDateTime()

        Select Case _loginMethod

            ' The user list login picks from a list of users instead of typing a name.
            Case LoginMethod.UserList
                TextBoxUserName.Visible = False
                ComboBoxUserList.Visible = True

        End Select

        'Load the xml setup
        LoadSetupXML()

        SetUserList()

        SetTimePunchHistory(TimePunchOrder.OldestToNewest)

        ' Only the product named exactly "EasyClock Stand Alone" checks and creates its local
        ' command table at startup.
        If System.Windows.Forms.Application.ProductName.Equals("EasyClock Stand Alone") Then
            UpdateDatabase()
        End If

        If LiveLinkConfiguration.TimeClockReloadEmptyEmployees = True Then
            TimerEmployeeRefresh.Enabled = True
        End If

        ' The connection timer and the SignalR status controls are enabled only when a hub URL is
        ' configured, matching the condition used to create the connection.
        If LiveLinkConfiguration.LiveLinkSignalRUrl_KeyExists Then
            TimerCheckSignalRConnection.Enabled = True
            pbSignalRState.Visible = True
            gbSignalR.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The capture object is always created, since it is also passed to the manager override
    ''' dialog; capture only starts when the reader is enabled.
    ''' </summary>
    Private Sub UserClock_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _reader = New DPFP.Capture.Capture()
        If EnableFingerprintReader Then
            FingerprintReaderHelper.StartCapture(_reader, Me)
        End If
    End Sub

#Region "SignalR"

    ''' <summary>
    ''' Does nothing without a configured hub URL, leaving _signalRConnection and _hubProxy unset.
    ''' Handlers are registered before Start so no broadcast is missed. Start is not waited on, and
    ''' any exception raised while setting up is logged rather than stopping the form.
    ''' </summary>
    Private Sub IntialiseSignalRConnection()

        If LiveLinkConfiguration.LiveLinkSignalRUrl_KeyExists Then
            _signalRConnection = New HubConnection(LiveLinkConfiguration.LiveLinkSignalRUrl)

            AddHandler _signalRConnection.StateChanged, AddressOf HubConnection_StateChanged
            Try
                _hubProxy = _signalRConnection.CreateHubProxy("LiveLinkHub")

                ' The hub's lease broadcast replaces the stored unique ID and session key through
                ' UpdateLease.
                _hubProxy.On(Of String, String)("BroadcastLease", AddressOf UpdateLease)

                _hubProxy.On(Of LiveLinkResponse, TimeBanditShiftValidation)("TimeBanditValidationCallback", AddressOf TimeBanditValidationCallback)

                _signalRConnection.Start()
            Catch ex As Exception
                MxLogger.LogError(MxLogger.LogCategory.Application, "Error connecting to LiveLink SignalR Hub: {0}", ex.Message)
            End Try

        End If

    End Sub

    Private Sub HubConnection_StateChanged(obj As StateChange)
        MxLogger.LogInformation(MxLogger.LogCategory.Application, obj.NewState.ToString)
    End Sub

    ''' <summary>
    ''' Later manager override dialogs are built from these fields, so they use the latest lease.
    ''' </summary>
    Public Sub UpdateLease(uniqueId As String, sessionKey As String)
        _uniqueID = uniqueId
        _sessionKey = sessionKey
        MxLogger.LogInformation(MxLogger.LogCategory.Application, "Userclock lease has been updated.")
    End Sub

    ''' <summary>
    ''' Flow: reset the display, validate through CanInsertTimePunch (which may run override dialogs
    ''' and builds the user), then insert the punch and show success or error. Form values are reset
    ''' after either outcome.
    ''' </summary>
    Public Sub TimeBanditValidationCallback(response As LiveLinkResponse, timeBanditShiftValidation As TimeBanditShiftValidation)
        ' The hub raises this on its own thread; the punch, its dialogs and its display run on the UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of LiveLinkResponse, TimeBanditShiftValidation)(AddressOf TimeBanditValidationCallback), response, timeBanditShiftValidation)
            Return
        End If

        EnableDisableGroupClockButtons()

        ResetDetails()

        Dim user As BusinessUser = Nothing

        If CanInsertTimePunch(response, timeBanditShiftValidation, user) Then
            ' The job ID is passed as text, and the punch type is cast to ShiftType for the insert
            ' and the display methods.
            If Not InsertTimePunch(user, CType(timeBanditShiftValidation.PunchType, ShiftType), timeBanditShiftValidation.JobId.ToString(), "null", timeBanditShiftValidation.ClockTime) Then
                LogEvent(EventLogEntryType.FailureAudit, "UserClock: Failed clocking in user ({0})", user.DisplayName)
                DisplayError(user, CType(timeBanditShiftValidation.PunchType, ShiftType))
                ResetFormValues()
            Else
                DisplaySuccess(user, CType(timeBanditShiftValidation.PunchType, ShiftType))
                ResetFormValues()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the punch may be recorded: the response succeeded and either no rules
    ''' failed, the user chose to clock in at the scheduled time, or a manager override was
    ''' accepted. A failed response, a cancel or a rejected override resets minimal values and
    ''' returns False. The user is always built from the callback data, so the caller can report on
    ''' it.
    ''' </summary>
    Private Function CanInsertTimePunch(response As LiveLinkResponse, timeBanditShiftValidation As TimeBanditShiftValidation, ByRef user As BusinessUser) As Boolean
        Dim results As Labour.TimePunchValidationResult() = Nothing
        Dim result As Labour.TimePunchValidationResult = Nothing

        user = New Brinofen.BusinessObjects.BusinessUser() With {.UserID = timeBanditShiftValidation.User.UserId, .UserName = timeBanditShiftValidation.User.UserName, .FirstName = timeBanditShiftValidation.User.FirstName, .LastName = timeBanditShiftValidation.User.LastName, .EmployeeID = timeBanditShiftValidation.User.EmployeeId}

        If response.ResponseCode = LiveLinkResponseCode.Success Then
            'Decompress the byte stream
            Using ms As IO.MemoryStream = mod_RENVATEC_Compression.DecompressByteArray(response.ResponseCompressedData, CompressionFormat.GZip)
                ' Rewinds the stream so the serializer reads from the first byte.
                ms.Position = 0

                'Then desrialise from the data stream
                Dim xmls As New Xml.Serialization.XmlSerializer(GetType(Labour.TimePunchValidationResult()))
                results = DirectCast(xmls.Deserialize(ms), Labour.TimePunchValidationResult())
            End Using

            ' No failed rules means the punch is allowed.
            If results Is Nothing OrElse results.Length = 0 Then
                Return True
            End If

            'Display error messages from all rules that have not been met
            Dim isOverridable As Boolean = True
            Dim errorMessage As New StringBuilder(1024)
            Dim errorsFound As Boolean = False
            Dim punchInEarlyErrorFlag As Boolean = False
            Dim shiftStartTime As DateTime

            For Each result In results
                ' Overridable only if every failed rule allows it; e.g. rules with True, False and
                ' True give False.
                isOverridable = isOverridable And result.ManagerCanOverride
                errorMessage.AppendFormat("* {0}{1}", result.ErrorMessage, vbNewLine)
                errorsFound = True

                ' The early clock-in choice is offered only when configuration allows it, the rule
                ' failed with ClockIn_TooSoon, and the punch is a start of shift.
                If LiveLinkConfiguration.TimeClockEmployeeCanClockInEarly AndAlso result.ErrorType = TimePunchValidationErrorType.TooEarly Then
                    ' The choice depends on the form's _currentShiftType, not on the punch type in
                    ' the callback.
                    If _currentShiftType = ShiftType.StartShift Then
                        punchInEarlyErrorFlag = True

                        shiftStartTime = result.ShiftStartTime

                        ' Records an override detail for an early start; a later accepted manager
                        ' override replaces it.
                        __managerOverrideDetail = String.Format("{0} - {1}", result.ErrorMessage, "Employee clock in early")
                    End If
                End If
            Next

            'If allowed then prompt the cashier to Clock In, Continue Shift or Request a Manager Override.
            If punchInEarlyErrorFlag Then
                ' The dialog is told whether all failed rules can be overridden. Each modal dialog
                ' is wrapped in a pair of EnableDisableGroupClockButtons calls.
                Dim action As New CustomDialog(isOverridable)

                EnableDisableGroupClockButtons()
                action.ShowDialog()
                EnableDisableGroupClockButtons()

                ' Clocking in as scheduled uses the rule's shift start time; e.g. a punch at 08:45
                ' against a 09:00 shift records 09:00, with no manager override.
                If action.IsClockInAsScheduled Then
                    _capturedTime = shiftStartTime
                    Return True
                End If

                ' Seeking approval skips the OK/Cancel prompt below and goes straight to the
                ' manager override dialog; any other choice still shows the prompt.
                If action.IsSeekingManagerApproval Then
                    errorsFound = False
                End If
            End If

            'If this user's punch is subject to rules not met, then prompt the cashier that a Manager Override is required.
            If errorsFound Then
                'Show and disable OK and CANCEL buttons
                EnableDisableGroupClockButtons()
                ' Lists every failed rule, one "* " line each, and asks whether to request an
                ' override.
                Dim response1 As DialogResult = MessageBox.Show(String.Format("{0}{1}Do you want to request a Manager Override?", errorMessage, vbNewLine), "Validation", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                EnableDisableGroupClockButtons()

                If response1 = DialogResult.Cancel Then
                    MinimalResetValues()
                    Return False
                End If
            End If

            Dim time As DateTime = timeBanditShiftValidation.ClockTime
            Dim labourDay As DateTime = timeBanditShiftValidation.LabourDay
            Dim punchType As Brinofen.BusinessObjects.Labour.SimpleTimePunchType = timeBanditShiftValidation.PunchType


            ' Built with the current lease, the capture object and the collected error text for
            ' every failed rule.
            _managerOverride = New Brinofen.POS.EasyClock.ManagerOverride(_uniqueID, _sessionKey, _entityID, user.FirstandLastName, user.UserName, user.UserID, "", timeBanditShiftValidation.ClockTime, punchType, errorMessage.ToString(), _identification, _reader, True)

            'Log the fact that a manager override is required for this user.
            LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation:- Manager override required for user ({0}).", user.DisplayName)
            ' Here result still holds the last element from the loop, so only that rule's message
            ' is logged.
            LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation:- Manager override details. DateTime.Now:- {0}. Time:- {1}. PunchType:- {2}. UserId:- {3}. Error Message:- {4}", DateTime.Now.ToString(), time.ToString(), punchType.ToString(), user.UserID, result.ErrorMessage)
            LogEvent(EventLogEntryType.Information, "UserClock - Remote Validation:- Current formatted time: {0}. Labourday: {1}", Trim(DateTime.Now.ToString(_dateFormat, _databaseCulture)), labourDay)

            'Display the manager override user details on the user clock screen
            DisplayManagerOverride(user)

            EnableDisableGroupClockButtons()

            'Run express shift override dialog and return control to this form.
            _managerOverride.ShowDialog()

            EnableDisableGroupClockButtons()

            ' On an accepted override the captured time is logged, then the dialog and captured
            ' time are cleared. Fingerprint capture is restarted whether or not the override was
            ' accepted.
            If _managerOverride.ValidOverride Then

                'Get the time and driver details as captured by the manager override from.
                _capturedTime = _managerOverride.Time
                ' Combines the last failed rule's message with the detail returned by the override
                ' dialog.
                __managerOverrideDetail = String.Format("{0} - {1}", result.ErrorMessage, _managerOverride.ManagerOverrideDetail)

                LogEvent(EventLogEntryType.SuccessAudit, "UserClock - Remote Validation: Succeeded with manager override for user ({0}-{1}) at {2}", user.DisplayName, user.UserID, _capturedTime)

                _managerOverride = Nothing
                _capturedTime = Nothing

                If LiveLinkConfiguration.EnableFingerprintReader = True Then
                    FingerprintReaderHelper.StartCapture(_reader, Me)
                End If

                Return True
            Else
                If LiveLinkConfiguration.EnableFingerprintReader = True Then
                    FingerprintReaderHelper.StartCapture(_reader, Me)
                End If

            End If
        End If

        ' Reached when the response was not a success or the override was not accepted.
        MinimalResetValues()

        Return False

    End Function

#End Region

    ''' <summary>
    ''' Checks for tbCommands in the local database and creates it when missing. object_id returns
    ''' NULL for a table that doesn't exist, so a DBNull in the first row triggers the CREATE TABLE.
    ''' </summary>
    Private Sub UpdateDatabase()

        Dim ds As DataSet
        Dim useODBC As Boolean = LiveLinkConfiguration.Use_ODBC_DB_Connect
        Dim ErrorText As String = String.Empty
        Dim sql As String = "SELECT object_id('tbCommands') As ObjectId;"

        If RENVATECGeneric_ListAll(useODBC, sql, "Objects", ds, ErrorText, True) Then

            ' Assumes the query returned one row; an existing table leaves the schema untouched.
            If ds.Tables("Objects").Rows(0)("ObjectId") Is DBNull.Value Then

                Dim addSql As New StringBuilder(256)

                addSql.AppendLine("CREATE TABLE [dbo].[tbCommands](")
                addSql.AppendLine("[CommandID] BIGINT IDENTITY(1,1) NOT NULL,")
                addSql.AppendLine("[Application] INT NOT NULL,")
                addSql.AppendLine("[Command] INT NOT NULL,")
                addSql.AppendLine("[CommandDate] DATETIME NOT NULL,")
                addSql.AppendLine("[Executed] BIT NOT NULL")
                addSql.AppendLine("CONSTRAINT [PK_tbCommands] PRIMARY KEY CLUSTERED ")
                addSql.AppendLine("(")
                addSql.AppendLine("[CommandID] ASC ")
                addSql.AppendLine(")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]")
                addSql.AppendLine(") ON [PRIMARY]")

                ' A failed create is logged with the SQL text and doesn't stop startup.
                If Not RENVATECGeneric_Execute(useODBC, addSql.ToString(), ErrorText) Then
                    LogEvent("Table setup error (tbLocalUsers): " & ErrorText & vbCrLf & vbCrLf & "Sql: " & addSql.ToString(), EventLogEntryType.Error, 0)
                Else
                    LogEvent("Table setup complete (tbLocalUsers)", EventLogEntryType.Information, 0)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does nothing if the setup file is missing or fails to load, leaving the designer texts and
    ''' the default "&lt;None&gt;" text. Otherwise it builds the none option from the file's job
    ''' code default and overrides labels, button texts, form height and job codes.
    ''' </summary>
    Private Sub LoadSetupXML()
        If IO.File.Exists(LiveLinkConfiguration.TimeClockSetupFile) Then
            Dim setup As UserClockSetup = UserClockSetup.LoadSetup(LiveLinkConfiguration.TimeClockSetupFile)

            If setup IsNot Nothing Then
                _comboboxNoneOptionText = setup.JobCodeDefault
                _comboboxNoneOption = New CodeDetail()
                _comboboxNoneOption.Code = _comboboxNoneOptionValue
                _comboboxNoneOption.Description = _comboboxNoneOptionText

                SetHelpLabel(LabelHeader, setup.Header)
                SetHelpLabel(LabelLoginHelp, setup.LoginHelp)
                SetHelpLabel(LabelJobHelp, setup.JobHelp)

                SetUpUsersTabLabel(setup)

                SetHelpLabel(LabelHistoryHelp, setup.HistoryHelp)
                SetHelpLabel(LabelUserName, setup.UserNameLabel)

                SetButtonLabel(ButtonStartShift, setup.StartShiftButtonLabel)
                SetButtonLabel(ButtonEndShift, setup.EndShiftButtonLabel)
                SetButtonLabel(ButtonStartBreak, setup.StartBreakButtonLabel)
                SetButtonLabel(ButtonEndBreak, setup.EndBreakButtonLabel)

                ' A FormHeight equal to its type's default (Nothing) leaves the height unchanged.
                If setup.FormHeight <> Nothing Then
                    Me.Height = setup.FormHeight
                End If

                ' Job codes are loaded without the none option.
                LoadComboBox(ComboBoxJobCode, setup.JobCodes, False)

            End If
        End If
    End Sub

    Private Sub SetUpUsersTabLabel(setup As UserClockSetup)

        TextBoxUserListDescription.Text = setup.UserListHelp
        TextBoxUserListDescription.BackColor = Color.White
        TextBoxUserListDescription.ForeColor = Color.Black
        TextBoxUserListDescription.ReadOnly = True

        TextBoxShowHideScrollBar()

    End Sub

#Region "Window Scroll Bar"
    'Shows the vertical scrollbar only when the text does not fit in the TextBox.
    Private Sub TextBoxShowHideScrollBar()
#Disable Warning BC42016 ' Conversion from 'Size' to 'SizeF' is narrowing.
        ' Measures the wrapped text within the box's client area to decide whether it overflows.
        Dim sz As SizeF = TextRenderer.MeasureText(TextBoxUserListDescription.Text, TextBoxUserListDescription.Font, TextBoxUserListDescription.ClientRectangle.Size, TextFormatFlags.WordBreak)
#Enable Warning BC42016 ' Conversion from 'Size' to 'SizeF' is narrowing.
        If sz.Height > TextBoxUserListDescription.Height Then
            TextBoxUserListDescription.ScrollBars = ScrollBars.Vertical
        Else
            TextBoxUserListDescription.ScrollBars = ScrollBars.None
        End If

    End Sub
#End Region

#Region "Load XML Setup"

    ''' <summary>
    ''' Empty or missing setup values keep the text set in the designer.
    ''' </summary>
    Private Sub SetHelpLabel(ByVal label As Label, ByVal value As String)
        If Not [String].IsNullOrEmpty(value) Then
            label.Text = value
        End If
    End Sub

    Private Sub SetButtonLabel(ByVal button As Button, ByVal value As String)
        If Not [String].IsNullOrEmpty(value) Then
            button.Text = value
        End If
    End Sub

    ''' <summary>
    ''' A missing or empty list leaves the combo box's items as they were; otherwise the items are
    ''' replaced, with the none option first if requested.
    ''' </summary>
    Private Sub LoadComboBox(ByVal comboBox As ComboBox, ByVal list As CodeDetail(), ByVal addNoneOption As Boolean)
        If list IsNot Nothing AndAlso list.Length > 0 Then

            comboBox.Items.Clear()

            If addNoneOption Then
                comboBox.Items.Add(_comboboxNoneOption)
            End If

            comboBox.Items.AddRange(list)
        End If
    End Sub

    ''' <summary>
    ''' True only when a CodeDetail is selected and its code differs from the none option's value,
    ''' so choosing "&lt;None&gt;" counts as no selection.
    ''' </summary>
    Private Function ComboBoxItemSelected(ByVal comboBox As ComboBox) As Boolean
        If comboBox.SelectedItem IsNot Nothing Then

            Dim value As String = DirectCast(comboBox.SelectedItem, CodeDetail).Code

            If value <> _comboboxNoneOptionValue Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Role items are DataRowView rows; the first column holds the key, and an empty key counts as
    ''' no selection.
    ''' </summary>
    Private Function ComboBoxJobRoleItemSelected(ByVal comboBox As ComboBox) As Boolean

        If comboBox.SelectedItem IsNot Nothing Then

            'This is a row in a datatable whereas the listbox above is a list of objects - we don't need any other column but the key column.
            Dim value As String = DirectCast(comboBox.SelectedItem, DataRowView)(0)

            If value <> "" Then
                Return True
            End If
        End If

        Return False
    End Function

#End Region

End Class
End Namespace
