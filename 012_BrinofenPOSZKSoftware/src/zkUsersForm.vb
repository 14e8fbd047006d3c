#Region "Imports"
Imports System.Threading
Imports Brinofen.Configuration
Imports Brinofen.POS.Common
Imports Brinofen.POS.ZKSoftware.zkCommunications
#End Region

Partial Public Class zkUsersForm
    Inherits System.Windows.Forms.Form

#Region "ENUM"
    ''' <summary>
    ''' Each value is passed unchanged as the last argument of DeleteEnrollData in SendUserUpdates.
    ''' Only All is used in this file.
    ''' </summary>
    Public Enum UserDeleteOptions
        PasswordData = 10
        Fingerprints = 11
        All = 12
    End Enum

    ''' <summary>
    ''' Drives ShowConnectionStatus, which maps each value to a status image, status-bar text and a
    ''' button state. Connected is set by the device's OnConnected event; the other values are set
    ''' by Connect and Disconnect.
    ''' </summary>
    Private Enum ConnectionStatus
        Disconnected
        Connected
        Connecting
        ErrorConnecting
        ConnectionWarning
        Disconnecting
    End Enum

    ''' <summary>
    ''' Each value is passed straight to the device's GetDeviceStatus as the status code to read, so
    ''' the numbers must keep their current values.
    ''' </summary>
    Private Enum DetailAction
        AdministratorCount = 1
        UsersCount = 2
        FingerprintTemplateCount = 3
        PasswordCount = 4
        AdministratorActions = 5
        AttendanceRecordsCount = 6
        FingerprintCapacity = 7
        UserCapacity = 8
        RecordingCapacity = 9
    End Enum

    ''' <summary>
    ''' Records which image the connection-timeout warning showed last, so
    ''' timerConnectionTimeout_Tick can alternate images on each tick. NotSet means no warning is
    ''' active.
    ''' </summary>
    Private Enum PendingTimeoutImage
        NotSet
        WarningImage
        TimeImage
    End Enum

    ''' <summary>
    ''' These values index ListViewItem.SubItems in ShowUserList, so their order must match the
    ''' column order of listViewUsers.
    ''' </summary>
    Private Enum UserListColumns
        EnrollNumber
        Name
        Privilege
        Enabled
    End Enum
#End Region

#Region "Data Declarations"
    ''' <summary>
    ''' WithEvents lets the Connected method handle OnConnected. A new instance is created for each
    ''' connection and set to Nothing on disconnect.
    ''' </summary>
    Private WithEvents _zkDevice As zkemkeeper.CZKEM

    ''' <summary>
    ''' Filled by zkFingerPrint.GetMutex in ConnectDevice. It is released through
    ''' zkFingerPrint.ReleaseMutex when connecting fails or when DisconnectDevice runs.
    ''' </summary>
    Private _zkMutex As Mutex
    Private _mutexOwner As Boolean = False
    ''' <summary>
    ''' Local working copy of the device users. Edits only change each entry's Status until
    ''' menuItemUploadUsers_Click sends them, and GetUserList replaces the whole list.
    ''' </summary>
    Private _userList As List(Of zkUser)
    ''' <summary>
    ''' Index into _userList of the entry passed to zkUserEditForm or flagged for deletion. It is
    ''' set again by each user menu handler before use.
    ''' </summary>
    Private _userEditIndex As Integer

    ''' <summary>
    ''' When this many seconds or fewer remain before the connection timeout, the tick handler
    ''' starts flashing the status image.
    ''' </summary>
    Private Const _timeoutWarningSeconds As Integer = 30
    Private _lastTimeoutImage As PendingTimeoutImage = PendingTimeoutImage.WarningImage
    ''' <summary>
    ''' Both timeouts are set in zkUsersForm_Load from configuration minutes times 60. They are
    ''' compared against counters that go up by one on each timer tick.
    ''' </summary>
    Private _connectionTimeoutSeconds As Integer
    Private _connectionTimeoutCounter As Integer
    ''' <summary>
    ''' True while the mouse is over the status image, so the warning flash shows the refresh image
    ''' instead of the warning image.
    ''' </summary>
    Private _connectionRefreshClick As Boolean
    Private _authorised As Boolean
    Private _authorisationTimeoutSeconds As Integer
    Private _authorisationTimeoutCounter As Integer
    Private _ipaddress As String
    Private _port As Integer
    Private _connectStatus As ConnectionStatus = ConnectionStatus.Disconnected
#End Region

#Region "Connection Functions"

    ''' <summary>
    ''' Closes the device connection and releases the mutex before the base form disposal runs.
    ''' </summary>
    Public Overloads Sub Dispose()
        DisconnectDevice()
        MyBase.Dispose(True)
    End Sub

    ''' <summary>
    ''' ConnectDevice relies on this event to move the state to Connected. GetDeviceDetails does
    ''' nothing until that has happened.
    ''' </summary>
    Private Sub Connected() Handles _zkDevice.OnConnected
        _connectStatus = ConnectionStatus.Connected
    End Sub
    Private Sub Disconnected()
        _connectStatus = ConnectionStatus.Disconnected
    End Sub
    ''' <summary>
    ''' Shows Connecting before the blocking connect attempt so the UI repaints first. On success
    ''' the status is left to ConnectDevice and the OnConnected event.
    ''' </summary>
    Private Sub Connect()
        _connectStatus = ConnectionStatus.Connecting
        ShowConnectionStatus()
        If (Not ConnectDevice()) Then
            _connectStatus = ConnectionStatus.ErrorConnecting
            ShowConnectionStatus()
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the mutex was obtained and Connect_Net succeeded. Every failure path
    ''' after the mutex is taken releases it, so a later attempt can get it again.
    ''' </summary>
    Private Function ConnectDevice() As Boolean
        Dim status As Boolean = True

        If String.IsNullOrEmpty(_ipaddress) Then
            MessageBox.Show("IP address must be set", "IP Address",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        Try
            ' If the mutex cannot be obtained, the handle is closed and cleared and no connection
            ' is attempted.
            If (Not zkFingerPrint.GetMutex(_zkMutex, _mutexOwner)) Then
                _zkMutex.Close()
                _zkMutex = Nothing
                Return False
            End If

            _zkDevice = New zkemkeeper.CZKEMClass()
            ' After a successful connect, the timeout countdown restarts and the details tab is
            ' filled. The details are read only if OnConnected has already set the status to
            ' Connected.
            If (_zkDevice.Connect_Net(_ipaddress, _port)) Then
                ShowConnectionStatus()

                ResetConnectionTimeout()
                GetDeviceDetails()
            Else
                zkFingerPrint.ReleaseMutex(_zkMutex)
                status = False
            End If
        Catch ex As Exception
            ' Any exception from creating or connecting the device object also releases the mutex
            ' and reports failure.
            zkFingerPrint.ReleaseMutex(_zkMutex)
            status = False
        End Try

        Return status
    End Function
    ''' <summary>
    ''' Besides closing the device, stops the inactivity countdown and hides its widgets, so a later
    ''' connect starts again from ResetConnectionTimeout.
    ''' </summary>
    Private Sub Disconnect()
        _connectStatus = ConnectionStatus.Disconnecting
        ShowConnectionStatus()
        DisconnectDevice()
        _connectStatus = ConnectionStatus.Disconnected
        ShowConnectionStatus()
        timerConnectionTimeout.Enabled = False
        statusTimeout.Visible = False
        progressConnectTimeout.Visible = False
        progressConnectTimeout.Enabled = False
        _lastTimeoutImage = PendingTimeoutImage.NotSet
    End Sub
    ''' <summary>
    ''' Returns False if no device object existed or if Disconnect threw. The mutex release runs in
    ''' both cases.
    ''' </summary>
    Private Function DisconnectDevice() As Boolean
        Dim bRet As Boolean = True

        If (_zkDevice IsNot Nothing) Then
            Try
                _zkDevice.Disconnect()
            Catch ex As Exception
                bRet = False
            End Try
            _zkDevice = Nothing
        Else
            bRet = False
        End If

        ' And, unlike AndAlso, evaluates both sides, so ReleaseMutex is called even when bRet is
        ' already False.
        bRet = bRet And zkFingerPrint.ReleaseMutex(_zkMutex)
        Return bRet
    End Function
    ''' <summary>
    ''' On a successful restart request the form disconnects, since the device drops the link while
    ''' it reboots.
    ''' </summary>
    Private Sub RebootDevice()
        Try
            statusBar.Text = "Rebooting device..."
            If _zkDevice.RestartDevice(_zkDevice.MachineNumber) Then
                statusBar.Text = "Device rebooted"
                Disconnect()
            Else
                statusBar.Text = "Error rebooting device"
            End If
        Catch ex As Exception
            statusBar.Text = "Exception occurred rebooting device..."
            LogEvent(EventLogEntryType.Error, "ZK Device: Exception occurred rebooting device. Exception: {0}", ex.ToString)
        End Try
    End Sub
#End Region

#Region "User Functions"
    ''' <summary>
    ''' Rebuilds _userList from the device, discarding any pending local changes, then redraws the
    ''' list view. Returns False only when ReadAllUserID fails, so a readable device with no users
    ''' yields True and an empty list.
    ''' </summary>
    Private Function GetUserList() As Boolean
        Dim userEnrollNumber As Integer
        Dim userMachineNumber As Integer
        Dim userBackupNumber As Integer
        Dim userPrivilege As Integer
        Dim userEnable As Integer
        Dim bRet As Boolean = True
        Dim userName As String
        Dim userPassword As String
        Dim userEnabled As Boolean
        Dim userPIN2 As Integer

        ' Get list of all the users
        _userList = New List(Of zkUser)
        ' ReadAllUserID loads the user IDs into the SDK. GetAllUserID then returns one user per
        ' call until it returns False.
        If (_zkDevice.ReadAllUserID(_zkDevice.MachineNumber)) Then
            While (_zkDevice.GetAllUserID(_zkDevice.MachineNumber, userEnrollNumber, userMachineNumber, userBackupNumber, userPrivilege, userEnable))
                ' Resetting these on each pass stops a user whose GetUserInfo fails from
                ' inheriting the previous user's name, password or PIN2.
                userName = String.Empty
                userPassword = String.Empty
                userPIN2 = 0
                ' Starting value from the ID enumeration. GetUserInfo may overwrite it with the
                ' device's own flag.
                userEnabled = (userEnable <> 0)

                ' Get the users information
                If _zkDevice.GetUserInfo(userMachineNumber, userEnrollNumber, userName, userPassword, userPrivilege, userEnabled) Then
                    ' Get PIN2
                    _zkDevice.GetPIN2(userEnrollNumber, userPIN2)
                End If

                ' Put together the user information
                _userList.Add(New zkUser(userName, userPassword, userPIN2, userEnrollNumber, userMachineNumber, userBackupNumber, userPrivilege, userEnabled))
            End While
        Else
            ' This branch is the only way GetUserList reports failure.
            LogEvent(EventLogEntryType.Error, "ZK Device: Failed to get all the user information. There appears to be no users on the device.")
            bRet = False
        End If

        ' Called on failure as well, so the list view is cleared to match the now empty _userList.
        ShowUserList()

        Return bRet
    End Function
    ''' <summary>
    ''' Walks the pending statuses: Delete removes all enrol data for the user, while Add and Edit
    ''' write the user's info. Entries with any other status are skipped. The device calls' return
    ''' values are not checked, so callers reload the list afterwards to see the real result.
    ''' </summary>
    Private Sub SendUserUpdates()
        ' Delete the users
        For Each deviceUser As zkUser In _userList
            Select Case deviceUser.Status
                Case zkUser.UserStatus.Delete
                    ' The machine number fills both the first and the third arguments, and
                    ' UserDeleteOptions.All fills the last one.
                    _zkDevice.DeleteEnrollData(_zkDevice.MachineNumber, deviceUser.EnrollNumber, _zkDevice.MachineNumber, UserDeleteOptions.All)
                    LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Deleted user (Enroll #: {0} Backup: {1})", deviceUser.EnrollNumber, deviceUser.BackupNumber)
                Case zkUser.UserStatus.Add, zkUser.UserStatus.Edit
                    _zkDevice.SetUserInfo(_zkDevice.MachineNumber, deviceUser.EnrollNumber, deviceUser.Name, deviceUser.Password, deviceUser.Privilege, deviceUser.Enabled)
            End Select
        Next
    End Sub
#End Region

#Region "Device Information"
    ''' <summary>
    ''' Fills the details tab only when connected. If an exception occurs it is logged, the
    ''' remaining fields are not updated, and fields already set keep their new values.
    ''' </summary>
    Private Sub GetDeviceDetails()
        Dim devDateTime As Date
        Dim year As Integer
        Dim month As Integer
        Dim day As Integer
        Dim hour As Integer
        Dim minute As Integer
        Dim second As Integer
        Dim timezone As String
        Dim localtime As Date

        If _connectStatus = ConnectionStatus.Connected Then
            Try
                ' PC time is read before the device calls so it is as close as possible to the
                ' device time shown beside it.
                localtime = Date.Now
                If _zkDevice.GetDeviceTime(_zkDevice.MachineNumber, year, month, day, hour, minute, second) Then
                    ' Date's constructor throws on out-of-range parts, and the Catch below logs
                    ' that.
                    devDateTime = New Date(year, month, day, hour, minute, second)
                    textDeviceDateTime.Text = devDateTime.ToString("dd-MMM-yyyy HH:mm:ss")
                End If
                timezone = String.Empty
                ' Reads timezone index 1 only. The text box keeps its previous value if the call
                ' returns False.
                If _zkDevice.GetTZInfo(_zkDevice.MachineNumber, 1, timezone) Then
                    textDeviceTimezone.Text = timezone
                End If
                ' Each GetDeviceStatus call returns -1 when the SDK call throws, so -1 on screen
                ' marks a failed read.
                textDeviceAdministratorActions.Text = GetDeviceStatus(DetailAction.AdministratorActions).ToString()
                textDeviceAdministrators.Text = GetDeviceStatus(DetailAction.AdministratorCount).ToString()
                textDeviceFingerprintCapacity.Text = GetDeviceStatus(DetailAction.FingerprintCapacity).ToString()
                textDeviceFingerprints.Text = GetDeviceStatus(DetailAction.FingerprintTemplateCount).ToString()
                textDeviceRecords.Text = GetDeviceStatus(DetailAction.AttendanceRecordsCount).ToString()
                textDeviceRecordsCapacity.Text = GetDeviceStatus(DetailAction.RecordingCapacity).ToString()
                textDeviceUserCapacity.Text = GetDeviceStatus(DetailAction.UserCapacity).ToString()
                textDeviceUsers.Text = GetDeviceStatus(DetailAction.UsersCount).ToString()

                ' Set the users record count on the administration section
                textAdministratorRecords.Text = textDeviceRecords.Text

                ' Populate screen with PC local time
                textLocaltime.Text = localtime.ToString("dd-MMM-yyyy HH:mm:ss")
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "ZK Device: Exception occurred getting device details. Exception: {0}", ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' value starts at -1 and is returned unchanged if the SDK call throws.
    ''' </summary>
    Private Function GetDeviceStatus(detail As DetailAction) As Integer
        Dim value As Integer = -1
        Try
            _zkDevice.GetDeviceStatus(_zkDevice.MachineNumber, detail, value)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "ZK Device: Exception occurred getting status of ({0}). Exception: {1}", detail.ToString, ex.ToString)
        End Try
        Return value
    End Function
    ''' <summary>
    ''' Success is logged whenever SetDeviceTime does not throw, whatever it returns.
    ''' </summary>
    Private Sub SynchroniseDeviceTime()
        If _connectStatus = ConnectionStatus.Connected Then
            Try
                _zkDevice.SetDeviceTime(_zkDevice.MachineNumber)
                LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Syncronised the time clock devices time with the local PC's time")
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "ZK Device: Exception occurred syncrhonising devices time. Exception: {0}", ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' ClearKeeperData's boolean result is only logged, not shown to the user.
    ''' </summary>
    Private Sub MasterReset()
        Try
            Dim ret As Boolean = _zkDevice.ClearKeeperData(_zkDevice.MachineNumber)

            LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Master reset performed on device. (Return status={0})", ret)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "ZK Device: Failed to perform master reset on device. Exception: {0}", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' ClearGLog's boolean result is only logged, not shown to the user.
    ''' </summary>
    Private Sub ClearRecords()
        Try
            Dim ret As Boolean = _zkDevice.ClearGLog(_zkDevice.MachineNumber)

            LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: TA data cleared from device. (Return status={0})", ret)
        Catch ex As Exception
            LogEvent(EventLogEntryType.Error, "ZK Device: Failed to clear TA data from device. Exception: {0}", ex.ToString)
        End Try
    End Sub
#End Region

#Region "Configuration Functions"
    ''' <summary>
    ''' Restores the setup controls from the stored fields, discarding unsaved edits.
    ''' </summary>
    Private Sub ResetIPAddressPort()
        ' Format the IP address
        textBoxIPAddress.Text = FormatIPAddress(_ipaddress)

        ' Set the port
        numericPort.Value = _port
    End Sub
    ''' <summary>
    ''' The one place that gates the UI on login. It enables the tabs, menus and connect button,
    ''' restarts the authorisation counter and runs its timer only while authorised, and removes the
    ''' console tab on logout.
    ''' </summary>
    Private Sub AuthoriseAccess(authorised As Boolean)
        ' Save the access status
        _authorised = authorised

        ' Set the login button access
        ButtonLogin.Enabled = Not authorised

        ' Other users tabs enabled
        tabZKMain.Enabled = authorised

        ' Main menu groups enable
        menuGroupDevice.Enabled = authorised
        menuGroupUsers.Enabled = authorised

        ' Connection button
        ButtonConnect.Enabled = authorised

        ' Reset the authorisation timeout counter
        _authorisationTimeoutCounter = 0
        timerAuthorisation.Enabled = authorised

        ' Remove the section if not authorised
        If Not authorised Then
            ' The console tab is added back only by an administrator login in ButtonLogin_Click.
            tabZKMain.TabPages.Remove(tabConsole)
        End If
    End Sub
#End Region

#Region "Set Values"
    ''' <summary>
    ''' Maps _connectStatus to an image, button state and status-bar text. The Connecting and
    ''' Disconnecting cases disable the connect button during the blocking call. DoEvents at the end
    ''' lets the change paint before that call runs.
    ''' </summary>
    Private Sub ShowConnectionStatus()
        Dim status As String = String.Empty

        Select Case _connectStatus
            Case ConnectionStatus.Connected
                pictureBoxStatus.Image = My.Resources.gear_ok
                SetConnectionButtons(True, True)
                status = String.Format("Connected to device (IP: {0} Port: {1})", _ipaddress, _port)
            Case ConnectionStatus.Connecting
                pictureBoxStatus.Image = My.Resources.gear_time
                SetConnectionButtons(False, False)
                status = String.Format("Connecting to device @ (IP: {0} Port: {1})", _ipaddress, _port)
            Case ConnectionStatus.Disconnected
                pictureBoxStatus.Image = My.Resources.gear_connection
                SetConnectionButtons(False, True)
                status = "Disconnected"
            Case ConnectionStatus.Disconnecting
                pictureBoxStatus.Image = My.Resources.gear_stop
                SetConnectionButtons(True, False)
                status = "Disconnecting from device...."
            Case ConnectionStatus.ConnectionWarning
                pictureBoxStatus.Image = My.Resources.gear_warning
                SetConnectionButtons(False, True)
                status = "Problem connecting to device"
            Case ConnectionStatus.ErrorConnecting
                pictureBoxStatus.Image = My.Resources.gear_error
                SetConnectionButtons(False, True)
                status = "Error connecting to device!"
            Case Else
                pictureBoxStatus.Image = My.Resources.gear_connection
                SetConnectionButtons(False, True)
                status = "Unknown connection status?!"
        End Select

        ' Show status message in status bar
        statusBar.Text = status

        ' Refresh the screen
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' connected picks which button label and menu set apply, and buttonEnabled then gates them.
    ''' For example, Disconnecting passes (True, False), so the button reads Disconnect but every
    ''' device action is disabled.
    ''' </summary>
    Private Sub SetConnectionButtons(connected As Boolean, buttonEnabled As Boolean)
        If (connected) Then
            ButtonConnect.Text = "Disconnect"
            menuItemConnect.Enabled = False
            menuItemDisconnect.Enabled = buttonEnabled
            menuItemReboot.Enabled = buttonEnabled
            menuItemGetDetail.Enabled = buttonEnabled
            menuItemGetUsers.Enabled = buttonEnabled
            menuItemAddUser.Enabled = buttonEnabled
            menuItemDeleteUser.Enabled = buttonEnabled
            menuItemEditUser.Enabled = buttonEnabled
            menuItemCancelUserChanges.Enabled = buttonEnabled
            menuItemUploadUsers.Enabled = buttonEnabled

            buttonAdministratorClear.Enabled = buttonEnabled
            buttonAdministratorReset.Enabled = buttonEnabled
            buttonTimeSynchronise.Enabled = buttonEnabled
        Else
            ButtonConnect.Text = "Connect"
            menuItemConnect.Enabled = buttonEnabled
            menuItemDisconnect.Enabled = False
            menuItemReboot.Enabled = False
            menuItemGetDetail.Enabled = False
            menuItemGetUsers.Enabled = False
            menuItemAddUser.Enabled = False
            menuItemDeleteUser.Enabled = False
            menuItemEditUser.Enabled = False
            menuItemCancelUserChanges.Enabled = False
            menuItemUploadUsers.Enabled = False

            buttonAdministratorClear.Enabled = False
            buttonAdministratorReset.Enabled = False
            buttonTimeSynchronise.Enabled = False
        End If

        ' The connect button also needs a login, whatever the connection state.
        ButtonConnect.Enabled = (_authorised And buttonEnabled)
    End Sub
    ''' <summary>
    ''' Restarts the inactivity countdown. It is called on connect and when the status image is
    ''' clicked.
    ''' </summary>
    Private Sub ResetConnectionTimeout()
        _connectionTimeoutCounter = 0
        _connectionRefreshClick = False
        timerConnectionTimeout.Enabled = True
        progressConnectTimeout.Value = 0
        ' Maximum equals the timeout in seconds because the tick handler adds 1 per tick.
        progressConnectTimeout.Maximum = _connectionTimeoutSeconds
        progressConnectTimeout.MarqueeAnimationSpeed = _connectionTimeoutSeconds * 1000
        progressConnectTimeout.Visible = True
        progressConnectTimeout.Enabled = True
        _lastTimeoutImage = PendingTimeoutImage.NotSet
    End Sub
    ''' <summary>
    ''' Redraws listViewUsers from _userList and stores each zkUser in its item's Tag, so the edit
    ''' and delete handlers can find it again. Items with a pending status are coloured: pink for
    ''' delete, light blue for edit, light green for add.
    ''' </summary>
    Private Sub ShowUserList()
        Dim listViewItem As ListViewItem

        ' Clear the list
        listViewUsers.Items.Clear()

        ' Put the users into the list
        For Each deviceUser As zkUser In _userList
            listViewItem = New ListViewItem(deviceUser.EnrollNumber.ToString)
            listViewItem.Tag = deviceUser
            listViewItem.ImageIndex = 0
            ' Adds one empty sub-item per column on top of the sub-item 0 made by the constructor,
            ' so indexing by UserListColumns stays in range.
            For index As Integer = 1 To listViewUsers.Columns.Count
                listViewItem.SubItems.Add("")
            Next
            listViewItem.SubItems(UserListColumns.Name).Text = deviceUser.Name
            listViewItem.SubItems(UserListColumns.EnrollNumber).Text = deviceUser.EnrollNumber.ToString()
            listViewItem.SubItems(UserListColumns.Privilege).Text = deviceUser.Privilege.ToString()
            listViewItem.SubItems(UserListColumns.Enabled).Text = deviceUser.Enabled.ToString()
            listViewItem.SubItems(UserListColumns.Name).Text = deviceUser.Name

            ' Check for status of the user, add a colour if ther has been a recent change
            ' which needs uploading
            Select Case deviceUser.Status
                Case zkUser.UserStatus.Delete
                    listViewItem.BackColor = Color.Pink
                Case zkUser.UserStatus.Edit
                    listViewItem.BackColor = Color.LightBlue
                Case zkUser.UserStatus.Add
                    listViewItem.BackColor = Color.LightGreen
            End Select

            listViewUsers.Items.Add(listViewItem)
        Next
    End Sub
#End Region

#Region "Formatting & Parsing"
    Private Function FormatIPAddress(ipAddress As String) As String
        Dim values() As String = ipAddress.Split(New [Char]() {"."c})
        If values.Length <> 4 Then
            Return ipAddress
        End If

        Return String.Format("{0}.{1}.{2}.{3}", values(0).PadLeft(3), values(1).PadLeft(3), values(2).PadLeft(3), values(3).PadLeft(3))
    End Function
    Private Function ParseIPAddress(ipAddress As String) As String
        Dim values() As String = ipAddress.Replace(" ", "").Split(New [Char]() {"."c})
        If values.Length <> 4 Then
            Return ipAddress
        End If

        Dim parts(3) As Integer
        For i As Integer = 0 To 3
            If Not Integer.TryParse(values(i).Trim(), parts(i)) Then
                Return ipAddress
            End If
        Next

        Return String.Format("{0}.{1}.{2}.{3}", parts(0), parts(1), parts(2), parts(3))
    End Function
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Releases the connection and mutex on close. The Dispose overload calls DisconnectDevice
    ''' again, which then finds no device object.
    ''' </summary>
    Private Sub zkUsersForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        DisconnectDevice()
    End Sub
    ''' <summary>
    ''' Loads the timeouts and device address from configuration and shows this PC's address for the
    ''' auth server. The form then starts in the disconnected, logged-out state.
    ''' </summary>
    Private Sub zkUsersForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Setup the connection values and show the form
        _connectionTimeoutSeconds = LiveLinkConfiguration.ZKFingerprintConnectionTimeoutMinutes * 60
        _authorisationTimeoutSeconds = LiveLinkConfiguration.ZKFingerprintAuthorisationTimeoutMinutes * 60
        _ipaddress = LiveLinkConfiguration.ZKFingerprintIP
        _port = LiveLinkConfiguration.ZKFingerprintPort

        ' Set the local IP address as a label reminder for the user
        Dim ipAddress As Net.IPAddress = zkServer.GetLocalIPAddress()
        If (ipAddress IsNot Nothing) Then
            textAuthServerIP.Text = ipAddress.ToString()
        Else
            textAuthServerIP.Text = "UNRESOLVED"
        End If
        numericAuthServerPort.Value = LiveLinkConfiguration.ZKFingerprintAuthServerPort

        ' Reset IP address, port number
        ResetIPAddressPort()

        ' Set to disconnected state
        ShowConnectionStatus()

        ' Setup Authorisation access
        AuthoriseAccess(False)
    End Sub

#End Region

#Region "Timeout Management"
    ''' <summary>
    ''' Counts one tick per second against _connectionTimeoutSeconds. With a 5-minute setting (300
    ''' seconds), the warning flash starts when the counter reaches 270 and Disconnect runs on tick
    ''' 301.
    ''' </summary>
    Private Sub timerConnectionTimeout_Tick(sender As Object, e As EventArgs) Handles timerConnectionTimeout.Tick
        Dim t As TimeSpan

        _connectionTimeoutCounter += 1
        If (_connectionTimeoutCounter > _connectionTimeoutSeconds) Then
            ' Timeout
            Disconnect()
        Else
            ' In the final _timeoutWarningSeconds, the image alternates on each tick between the
            ' clock image and the warning or refresh image, but only while connected.
            If (_connectionTimeoutSeconds - _connectionTimeoutCounter) <= _timeoutWarningSeconds Then
                ' Displaying Warning for timeout
                If (_connectStatus = ConnectionStatus.Connected) Then
                    If (_lastTimeoutImage = PendingTimeoutImage.TimeImage) Then
                        pictureBoxStatus.Image = If(_connectionRefreshClick, My.Resources.gear_refresh, My.Resources.gear_warning)
                        _lastTimeoutImage = PendingTimeoutImage.WarningImage
                    Else
                        pictureBoxStatus.Image = My.Resources.gear_time
                        _lastTimeoutImage = PendingTimeoutImage.TimeImage
                    End If
                End If
            Else
                ' Can clear warning flag
                _lastTimeoutImage = PendingTimeoutImage.NotSet
            End If

            ' Update timeout
            Try
                ' Remaining time; for example 300 - 45 = 255 seconds is shown as 04:15.
                t = New TimeSpan(0, 0, _connectionTimeoutSeconds - _connectionTimeoutCounter)
                statusTimeout.Text = String.Format("Connection will timeout in {0:00}:{1:00} : ", t.Minutes, t.Seconds)
                statusTimeout.Visible = True
                ' Errors while updating the countdown text or progress bar are ignored, so the
                ' tick still finishes.
                progressConnectTimeout.Value += 1
            Catch ex As Exception

            End Try
            ' Refresh the screen
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Logs the user out once the counter passes _authorisationTimeoutSeconds, and
    ''' AuthoriseAccess(False) also stops this timer. The counter is reset only in AuthoriseAccess.
    ''' </summary>
    Private Sub timerAuthorisation_Tick(sender As Object, e As EventArgs) Handles timerAuthorisation.Tick
        _authorisationTimeoutCounter += 1
        If (_authorisationTimeoutCounter > _authorisationTimeoutSeconds) Then
            ' Timeout
            statusBar.Text = "Authorisation timed out, login again"
            labelAuthorisationTimeout.Visible = True
            AuthoriseAccess(False)
        Else
            ' Refresh the screen
            Application.DoEvents()
        End If
    End Sub
#End Region

#Region "Connection Button Events"
    ''' <summary>
    ''' One handler serves the connect and disconnect menu items and the button. Only Connected
    ''' leads to Disconnect; every other state, including an error, tries Connect again.
    ''' </summary>
    Private Sub ButtonConnect_Click(sender As Object, e As EventArgs) _
        Handles menuItemConnect.Click, menuItemDisconnect.Click, ButtonConnect.Click
        Select Case _connectStatus
            Case ConnectionStatus.Connected
                Disconnect()
            Case Else
                Connect()
        End Select
    End Sub
#End Region

#Region "Connection Status Events"
    ''' <summary>
    ''' Clicking the status image restarts the inactivity countdown when logged in and connected.
    ''' </summary>
    Private Sub pictureBoxStatus_Click(sender As Object, e As EventArgs) Handles pictureBoxStatus.Click
        If _authorised Then
            If (_connectStatus = ConnectionStatus.Connected) Then
                ResetConnectionTimeout()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the refresh image as a hint that clicking will extend the connection.
    ''' </summary>
    Private Sub pictureBoxStatus_MouseEnter(sender As Object, e As EventArgs) Handles pictureBoxStatus.MouseEnter
        If _authorised Then
            _connectionRefreshClick = True
            If (_connectStatus = ConnectionStatus.Connected) Then
                pictureBoxStatus.Image = My.Resources.gear_refresh
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores the normal status image only outside the warning period. Inside that period the
    ''' tick handler manages the image.
    ''' </summary>
    Private Sub pictureBoxStatus_MouseLeave(sender As Object, e As EventArgs) Handles pictureBoxStatus.MouseLeave
        _connectionRefreshClick = False
        If (_authorised) Then
            If (_connectStatus = ConnectionStatus.Connected) Then
                If (_lastTimeoutImage = PendingTimeoutImage.NotSet) Then
                    ShowConnectionStatus()
                End If
            End If
        End If
    End Sub
#End Region

#Region "Users/Details Menu Items"
    ''' <summary>
    ''' Requires a connection. On success the menu item is relabelled to show that later clicks
    ''' refresh the list, and the users tab is brought forward.
    ''' </summary>
    Private Sub menuItemRefreshUsers_Click(sender As Object, e As EventArgs) Handles menuItemGetUsers.Click
        If _connectStatus <> ConnectionStatus.Connected Then
            statusBar.Text = "Error getting user list! Not connected"
            MessageBox.Show("Can not get user list, not currently connected to the device.",
                            "Get Users", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If Not GetUserList() Then
            statusBar.Text = "No users on device"
            MessageBox.Show("There are no users on the device.",
                            "Get Users", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        menuItemGetUsers.Text = "Refresh User List"
        tabZKMain.SelectedTab = tabUsers
        tabUsers.Focus()
    End Sub
    ''' <summary>
    ''' Requires a connection, then refreshes the details tab and relabels the menu item.
    ''' </summary>
    Private Sub menuItemGetDetail_Click(sender As Object, e As EventArgs) Handles menuItemGetDetail.Click
        If _connectStatus <> ConnectionStatus.Connected Then
            statusBar.Text = "Can not get device details! Not connected"
            MessageBox.Show("Can not get device details, not currently connected.",
                            "Device Details", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        GetDeviceDetails()

        menuItemGetDetail.Text = "Refresh Detail"
    End Sub
    ''' <summary>
    ''' Requires a connection and a Yes confirmation before RebootDevice runs.
    ''' </summary>
    Private Sub menuItemReboot_Click(sender As Object, e As EventArgs) Handles menuItemReboot.Click
        If _connectStatus <> ConnectionStatus.Connected Then
            statusBar.Text = "Can not reboot device! Not connected"
            MessageBox.Show("Can not reboot device, not currently connected.",
                            "Device Reboot", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If MessageBox.Show("Are you sure you want to reboot the device?",
                           "Device Reboot", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            RebootDevice()
        End If
    End Sub
#End Region

#Region "Setup Page"
    ''' <summary>
    ''' Normalises the typed address with ParseIPAddress, stores the address and port in the fields
    ''' and configuration, and saves the settings. An open connection is not affected; the new
    ''' values apply on the next Connect.
    ''' </summary>
    Private Sub ButtonSetupSave_Click(sender As Object, e As EventArgs) Handles buttonSetupSave.Click
        _ipaddress = ParseIPAddress(textBoxIPAddress.Text)
        _port = Convert.ToInt32(numericPort.Value)
        LiveLinkConfiguration.ZKFingerprintIP = _ipaddress
        LiveLinkConfiguration.ZKFingerprintPort = Convert.ToInt32(numericPort.Value)
        MxAppSettingsBase.Save()
    End Sub
    Private Sub ButtonSetupCancel_Click(sender As Object, e As EventArgs) Handles buttonSetupCancel.Click
        ResetIPAddressPort()
    End Sub

    ''' <summary>
    ''' Stores the auth server port in configuration and saves it; this form only displays and
    ''' stores the value.
    ''' </summary>
    Private Sub buttonAuthServerSave_Click(sender As Object, e As EventArgs) Handles buttonAuthServerSave.Click
        LiveLinkConfiguration.ZKFingerprintAuthServerPort = Convert.ToInt32(numericAuthServerPort.Value)
        MxAppSettingsBase.Save()
    End Sub
    Private Sub buttonAuthServerCancel_Click(sender As Object, e As EventArgs) Handles buttonAuthServerCancel.Click
        numericAuthServerPort.Value = LiveLinkConfiguration.ZKFingerprintAuthServerPort
    End Sub
#End Region

#Region "Device - Details"
    ''' <summary>
    ''' Synchronises the time, then reads the details again so the new device time appears next to
    ''' the PC time.
    ''' </summary>
    Private Sub ButtonTimeSynchronise_Click(sender As Object, e As EventArgs) Handles buttonTimeSynchronise.Click
        SynchroniseDeviceTime()
        GetDeviceDetails()
    End Sub
#End Region

#Region "Users - User List"
    Private Sub menuItemExit_Click(sender As Object, e As EventArgs) Handles menuItemExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Discards pending changes by reading the device list again. Does nothing if no list has been
    ''' loaded or the list is empty.
    ''' </summary>
    Private Sub menuItemCancelUserChanges_Click(sender As Object, e As EventArgs) Handles menuItemCancelUserChanges.Click
        If (_userList IsNot Nothing AndAlso _userList.Count > 0) AndAlso
           Not GetUserList() Then
            MessageBox.Show("Failed to refresh user list, try re-connecting to the time clock",
                            "Users", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub
    ''' <summary>
    ''' Sends pending changes, then reloads from the device. The reload clears all local statuses
    ''' and shows what the device now holds.
    ''' </summary>
    Private Sub menuItemUploadUsers_Click(sender As Object, e As EventArgs) Handles menuItemUploadUsers.Click
        If (_userList IsNot Nothing AndAlso _userList.Count > 0) Then
            SendUserUpdates()

            ' Refresh the user list
            GetUserList()
        End If
    End Sub

    ''' <summary>
    ''' Opens zkUserEditForm on the focused user's entry. Only a saved dialog marks the entry Edit,
    ''' and the list is redrawn either way.
    ''' </summary>
    Private Sub menuItemEditUser_Click(sender As Object, e As EventArgs) Handles menuItemEditUser.Click
        If (_userList IsNot Nothing AndAlso _userList.Count >= 0 AndAlso listViewUsers.FocusedItem IsNot Nothing) Then

            ' Get the selected user, get the user index
            _userEditIndex = _userList.IndexOf(listViewUsers.FocusedItem.Tag)
            ' IndexOf returns -1 when the focused item's Tag matches no entry in the current
            ' _userList.
            If _userEditIndex < 0 Then
                MessageBox.Show("Could not match user, try refreshing the user list.",
                            "Users", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' Create a new user edit form and display it
            Dim form As New zkUserEditForm(_userList, _userEditIndex, zkUser.UserStatus.Edit)
            form.ShowDialog()
            If (form.SavedResult) Then
                _userList(_userEditIndex).Status = zkUser.UserStatus.Edit
            End If
            ShowUserList()
        End If
    End Sub
    ''' <summary>
    ''' Inserts a blank user at the top of _userList before the dialog, so zkUserEditForm can edit
    ''' it at index 0. The entry stays in the list even if the dialog is not saved. Only a saved
    ''' entry is marked Add, which is the status SendUserUpdates sends.
    ''' </summary>
    Private Sub menuItemAddUser_Click(sender As Object, e As EventArgs) Handles menuItemAddUser.Click, menuItemNewUser.Click
        If (_userList Is Nothing) Then
            _userList = New List(Of zkUser)
        End If

        ' The new user's MachineNumber comes from the device object, so adding needs one.
        If _zkDevice Is Nothing Then
            statusBar.Text = "Can not add user! Not connected"
            Return
        End If

        Dim newUser As New zkUser(String.Empty, String.Empty, 0, 0, _zkDevice.MachineNumber, 0, 0, True)
        _userList.Insert(0, newUser)
        _userEditIndex = 0
        Dim form As New zkUserEditForm(_userList, _userEditIndex, zkUser.UserStatus.Add)
        form.ShowDialog()
        If (form.SavedResult) Then
            _userList(_userEditIndex).Status = zkUser.UserStatus.Add
        End If
        ShowUserList()
    End Sub
    ''' <summary>
    ''' Only flags the user; nothing is removed from the device until the upload sends it. Pink is
    ''' set directly on the item instead of redrawing the list.
    ''' </summary>
    Private Sub menuItemDeleteUser_Click(sender As Object, e As EventArgs) Handles menuItemDeleteUser.Click
        If (_userList IsNot Nothing AndAlso _userList.Count >= 0 AndAlso listViewUsers.FocusedItem IsNot Nothing) Then
            ' Get the selected user, get the user index
            _userEditIndex = _userList.IndexOf(listViewUsers.FocusedItem.Tag)
            If _userEditIndex < 0 Then
                MessageBox.Show("Could not match user to delete, try refreshing the user list.",
                                "Users", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            ' Set user for deletion
            _userList(_userEditIndex).Status = zkUser.UserStatus.Delete

            ' Show user has been flagged red for deletion
            listViewUsers.FocusedItem.BackColor = Color.Pink
        End If
    End Sub

    ''' <summary>
    ''' The administrator password grants login plus the console tab; otherwise the configured
    ''' access code is required. The password box is cleared whatever the outcome.
    ''' </summary>
    Private Sub ButtonLogin_Click(sender As Object, e As EventArgs) Handles ButtonLogin.Click
        Dim authorised As Boolean = False

        ' See if this is an administrator password, this entitles a little more system access for debugging purposes
        If ValidateAdministratorPassword(textLoginPassword.Text) Then
            LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Successful administrator login to user maintenance application (Will show console section)")
            tabZKMain.TabPages.Add(tabConsole)
            authorised = True
        End If

        ' Send Authorisation
        If (authorised OrElse textLoginPassword.Text = LiveLinkConfiguration.AccessCode) Then
            AuthoriseAccess(True)
            statusBar.Text = String.Format("Login authorised @ {0}", Date.Now.ToString("dd-MMM-yyyy HH:mm:ss"))
            LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Successful login to user maintenance application")
        Else
            AuthoriseAccess(False)
            LogEvent(EventLogEntryType.FailureAudit, "ZK Device: Failed to login to user maintenance application")
        End If

        ' Clear authorisation timeout label
        labelAuthorisationTimeout.Visible = False
        textLoginPassword.Text = String.Empty
    End Sub
#End Region

#Region "Administrator"
    ''' <summary>
    ''' The accepted value is built from a fixed prefix plus the current month and day, two digits
    ''' each, so it changes daily with the PC clock.
    ''' </summary>
    Private Function ValidateAdministratorPassword(enteredPassword As String) As Boolean
        Dim today As Date = Date.Now
        Dim pwd As String = String.Format("mx{0:00}{1:00}", today.Month, today.Day)

        If enteredPassword <> pwd Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks the connection before the password and returns quietly when not connected. Otherwise
    ''' the password box is cleared whether or not the password matched.
    ''' </summary>
    Private Sub buttonAdministratorClear_Click(sender As Object, e As EventArgs) Handles buttonAdministratorClear.Click
        If (_connectStatus <> ConnectionStatus.Connected) Then
            LogEvent(EventLogEntryType.Warning, "ZK Device: No active connection to device, cannot clear TA records")
            Return
        End If
        If Not ValidateAdministratorPassword(textMasterResetPassword.Text) Then
            LogEvent(EventLogEntryType.FailureAudit, "ZK Device: Failed authentication to perform administrator clear of records")
            MessageBox.Show("Invalid password!", "Authorisation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            textMasterResetPassword.Text = String.Empty
            Return
        End If
        textMasterResetPassword.Text = String.Empty

        LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Successful authentication to perform administrator clear of records")

        ClearRecords()

        ' Refresh details
        GetDeviceDetails()
    End Sub
    ''' <summary>
    ''' Unlike the clear button, this checks the password and logs a successful match before testing
    ''' the connection. A correct password entered while disconnected is therefore logged and then
    ''' rejected.
    ''' </summary>
    Private Sub buttonAdministratorReset_Click(sender As Object, e As EventArgs) Handles buttonAdministratorReset.Click
        If Not ValidateAdministratorPassword(textMasterResetPassword.Text) Then
            LogEvent(EventLogEntryType.FailureAudit, "ZK Device: Failed authentication to perform administrator master reset on device")
            MessageBox.Show("Invalid password!", "Authorisation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            textMasterResetPassword.Text = String.Empty
            Return
        End If
        textMasterResetPassword.Text = String.Empty

        LogEvent(EventLogEntryType.SuccessAudit, "ZK Device: Successful authentication to perform administrator master reset on device")
        If (_connectStatus <> ConnectionStatus.Connected) Then
            LogEvent(EventLogEntryType.Warning, "ZK Device: No active connection to device, cannot perform master reset")
            Return
        End If

        MasterReset()

        ' Refresh details
        GetDeviceDetails()
    End Sub
#End Region

End Class
