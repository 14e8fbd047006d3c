<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class zkUsersForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(zkUsersForm))
        Me.menuZKMain = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuGroupDevice = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemGetDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemReboot = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuGroupUsers = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemGetUsers = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemAddUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemCancelUserChanges = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemUploadUsers = New System.Windows.Forms.ToolStripMenuItem()
        Me.statusZKMain = New System.Windows.Forms.StatusStrip()
        Me.progressConnectTimeout = New System.Windows.Forms.ToolStripProgressBar()
        Me.statusTimeout = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusBar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ButtonConnect = New System.Windows.Forms.Button()
        Me.tabUsers = New System.Windows.Forms.TabPage()
        Me.listViewUsers = New System.Windows.Forms.ListView()
        Me.colEnrollNumber = New System.Windows.Forms.ColumnHeader()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colPrivilege = New System.Windows.Forms.ColumnHeader()
        Me.colEnabled = New System.Windows.Forms.ColumnHeader()
        Me.contextMenuUserList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuItemEditUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemDeleteUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuItemNewUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.pictureUsers = New System.Windows.Forms.PictureBox()
        Me.labelMain = New System.Windows.Forms.Label()
        Me.tabZKMain = New System.Windows.Forms.TabControl()
        Me.tabDevice = New System.Windows.Forms.TabPage()
        Me.groupBoxDeviceDetails = New System.Windows.Forms.GroupBox()
        Me.lbLine3 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.textDeviceUserCapacity = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.textDeviceAdministratorActions = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.textDeviceAdministrators = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.textDeviceRecordsCapacity = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.textDeviceFingerprints = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.textDeviceFingerprintCapacity = New System.Windows.Forms.TextBox()
        Me.labelDeviceRecords = New System.Windows.Forms.Label()
        Me.textDeviceRecords = New System.Windows.Forms.TextBox()
        Me.labelDeviceUsers = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.textDeviceUsers = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.groupBoxSetup = New System.Windows.Forms.GroupBox()
        Me.lbLine2 = New System.Windows.Forms.Label()
        Me.lbLine1 = New System.Windows.Forms.Label()
        Me.buttonTimeSynchronise = New System.Windows.Forms.Button()
        Me.LabelPClocalTimeInfo = New System.Windows.Forms.Label()
        Me.textLocaltime = New System.Windows.Forms.TextBox()
        Me.labelPcDatetime = New System.Windows.Forms.Label()
        Me.textDeviceTimezone = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.textDeviceDateTime = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pictureSetup = New System.Windows.Forms.PictureBox()
        Me.labelSetup = New System.Windows.Forms.Label()
        Me.buttonSetupCancel = New System.Windows.Forms.Button()
        Me.buttonSetupSave = New System.Windows.Forms.Button()
        Me.labelIPAddress = New System.Windows.Forms.Label()
        Me.textBoxIPAddress = New System.Windows.Forms.MaskedTextBox()
        Me.labelPort = New System.Windows.Forms.Label()
        Me.numericPort = New System.Windows.Forms.NumericUpDown()
        Me.tabAdministrator = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelAdministratorPassword = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.textMasterResetPassword = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.textAdministratorRecords = New System.Windows.Forms.TextBox()
        Me.buttonAdministratorReset = New System.Windows.Forms.Button()
        Me.buttonAdministratorClear = New System.Windows.Forms.Button()
        Me.pictureMaintenance = New System.Windows.Forms.PictureBox()
        Me.labelMaintenanceDescription = New System.Windows.Forms.Label()
        Me.LabelRecordsReset = New System.Windows.Forms.Label()
        Me.GroupBoxAuthServer = New System.Windows.Forms.GroupBox()
        Me.textAuthServerIP = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.LabelAuthServerDescription = New System.Windows.Forms.Label()
        Me.buttonAuthServerCancel = New System.Windows.Forms.Button()
        Me.buttonAuthServerSave = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.numericAuthServerPort = New System.Windows.Forms.NumericUpDown()
        Me.pictureBoxStatus = New System.Windows.Forms.PictureBox()
        Me.timerConnectionTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.textLoginPassword = New System.Windows.Forms.TextBox()
        Me.ButtonLogin = New System.Windows.Forms.Button()
        Me.timerAuthorisation = New System.Windows.Forms.Timer(Me.components)
        Me.labelAuthorisationTimeout = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.numericConsolePort = New System.Windows.Forms.NumericUpDown()
        Me.labelConsoleDescription = New System.Windows.Forms.Label()
        Me.tabConsole = New System.Windows.Forms.TabPage()
        Me.textConsoleDebug = New System.Windows.Forms.TextBox()
        Me.pictureConsole = New System.Windows.Forms.PictureBox()
        Me.labelConsole = New System.Windows.Forms.Label()
        Me.pictureConsoleSetup = New System.Windows.Forms.PictureBox()
        Me.menuZKMain.SuspendLayout()
        Me.statusZKMain.SuspendLayout()
        Me.tabUsers.SuspendLayout()
        Me.contextMenuUserList.SuspendLayout()
        CType(Me.pictureUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabZKMain.SuspendLayout()
        Me.tabDevice.SuspendLayout()
        Me.groupBoxDeviceDetails.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBoxSetup.SuspendLayout()
        CType(Me.pictureSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAdministrator.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.pictureMaintenance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxAuthServer.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericAuthServerPort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureBoxStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numericConsolePort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConsole.SuspendLayout()
        CType(Me.pictureConsole, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureConsoleSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'menuZKMain
        '
        Me.menuZKMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem, Me.menuGroupDevice, Me.menuGroupUsers})
        Me.menuZKMain.Location = New System.Drawing.Point(0, 0)
        Me.menuZKMain.Name = "menuZKMain"
        Me.menuZKMain.Size = New System.Drawing.Size(791, 24)
        Me.menuZKMain.TabIndex = 0
        Me.menuZKMain.Text = "Menu"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemExit})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(45, 20)
        Me.MenuToolStripMenuItem.Text = "Menu"
        '
        'menuItemExit
        '
        Me.menuItemExit.Name = "menuItemExit"
        Me.menuItemExit.Size = New System.Drawing.Size(103, 22)
        Me.menuItemExit.Text = "Exit"
        '
        'menuGroupDevice
        '
        Me.menuGroupDevice.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemConnect, Me.menuItemDisconnect, Me.menuItemGetDetail, Me.menuItemReboot})
        Me.menuGroupDevice.Enabled = False
        Me.menuGroupDevice.Name = "menuGroupDevice"
        Me.menuGroupDevice.Size = New System.Drawing.Size(51, 20)
        Me.menuGroupDevice.Text = "Device"
        '
        'menuItemConnect
        '
        Me.menuItemConnect.Name = "menuItemConnect"
        Me.menuItemConnect.Size = New System.Drawing.Size(155, 22)
        Me.menuItemConnect.Text = "Connect"
        '
        'menuItemDisconnect
        '
        Me.menuItemDisconnect.Enabled = False
        Me.menuItemDisconnect.Name = "menuItemDisconnect"
        Me.menuItemDisconnect.Size = New System.Drawing.Size(155, 22)
        Me.menuItemDisconnect.Text = "Disconnect"
        '
        'menuItemGetDetail
        '
        Me.menuItemGetDetail.Enabled = False
        Me.menuItemGetDetail.Name = "menuItemGetDetail"
        Me.menuItemGetDetail.Size = New System.Drawing.Size(155, 22)
        Me.menuItemGetDetail.Text = "&Get Detail"
        '
        'menuItemReboot
        '
        Me.menuItemReboot.Enabled = False
        Me.menuItemReboot.Name = "menuItemReboot"
        Me.menuItemReboot.Size = New System.Drawing.Size(155, 22)
        Me.menuItemReboot.Text = "Reboot Device"
        '
        'menuGroupUsers
        '
        Me.menuGroupUsers.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemGetUsers, Me.menuItemAddUser, Me.menuItemCancelUserChanges, Me.menuItemUploadUsers})
        Me.menuGroupUsers.Enabled = False
        Me.menuGroupUsers.Name = "menuGroupUsers"
        Me.menuGroupUsers.Size = New System.Drawing.Size(46, 20)
        Me.menuGroupUsers.Text = "Users"
        '
        'menuItemGetUsers
        '
        Me.menuItemGetUsers.Enabled = False
        Me.menuItemGetUsers.Name = "menuItemGetUsers"
        Me.menuItemGetUsers.Size = New System.Drawing.Size(188, 22)
        Me.menuItemGetUsers.Text = "Get User List"
        '
        'menuItemAddUser
        '
        Me.menuItemAddUser.Enabled = False
        Me.menuItemAddUser.Name = "menuItemAddUser"
        Me.menuItemAddUser.Size = New System.Drawing.Size(188, 22)
        Me.menuItemAddUser.Text = "New User"
        '
        'menuItemCancelUserChanges
        '
        Me.menuItemCancelUserChanges.Enabled = False
        Me.menuItemCancelUserChanges.Name = "menuItemCancelUserChanges"
        Me.menuItemCancelUserChanges.Size = New System.Drawing.Size(188, 22)
        Me.menuItemCancelUserChanges.Text = "Cancel User Changes"
        '
        'menuItemUploadUsers
        '
        Me.menuItemUploadUsers.Enabled = False
        Me.menuItemUploadUsers.Name = "menuItemUploadUsers"
        Me.menuItemUploadUsers.Size = New System.Drawing.Size(188, 22)
        Me.menuItemUploadUsers.Text = "Upload User Changes"
        '
        'statusZKMain
        '
        Me.statusZKMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.progressConnectTimeout, Me.statusTimeout, Me.statusBar})
        Me.statusZKMain.Location = New System.Drawing.Point(0, 577)
        Me.statusZKMain.Name = "statusZKMain"
        Me.statusZKMain.Size = New System.Drawing.Size(791, 22)
        Me.statusZKMain.TabIndex = 2
        '
        'progressConnectTimeout
        '
        Me.progressConnectTimeout.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.progressConnectTimeout.Name = "progressConnectTimeout"
        Me.progressConnectTimeout.Size = New System.Drawing.Size(100, 16)
        Me.progressConnectTimeout.Step = 1
        Me.progressConnectTimeout.ToolTipText = "Connection timeout, when completed will automatically disconnect from device"
        Me.progressConnectTimeout.Visible = False
        '
        'statusTimeout
        '
        Me.statusTimeout.Name = "statusTimeout"
        Me.statusTimeout.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.statusTimeout.Size = New System.Drawing.Size(52, 17)
        Me.statusTimeout.Text = "Timeout :"
        Me.statusTimeout.Visible = False
        '
        'statusBar
        '
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(77, 17)
        Me.statusBar.Text = "Not connected"
        '
        'ButtonConnect
        '
        Me.ButtonConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonConnect.Enabled = False
        Me.ButtonConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonConnect.Location = New System.Drawing.Point(559, 29)
        Me.ButtonConnect.Name = "ButtonConnect"
        Me.ButtonConnect.Size = New System.Drawing.Size(169, 50)
        Me.ButtonConnect.TabIndex = 3
        Me.ButtonConnect.Text = "CONNECT"
        Me.ButtonConnect.UseVisualStyleBackColor = True
        '
        'tabUsers
        '
        Me.tabUsers.Controls.Add(Me.listViewUsers)
        Me.tabUsers.Controls.Add(Me.pictureUsers)
        Me.tabUsers.Controls.Add(Me.labelMain)
        Me.tabUsers.Location = New System.Drawing.Point(4, 22)
        Me.tabUsers.Name = "tabUsers"
        Me.tabUsers.Padding = New System.Windows.Forms.Padding(3)
        Me.tabUsers.Size = New System.Drawing.Size(783, 489)
        Me.tabUsers.TabIndex = 0
        Me.tabUsers.Text = "Users"
        Me.tabUsers.UseVisualStyleBackColor = True
        '
        'listViewUsers
        '
        Me.listViewUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listViewUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colEnrollNumber, Me.colName, Me.colPrivilege, Me.colEnabled})
        Me.listViewUsers.ContextMenuStrip = Me.contextMenuUserList
        Me.listViewUsers.FullRowSelect = True
        Me.listViewUsers.GridLines = True
        Me.listViewUsers.Location = New System.Drawing.Point(9, 77)
        Me.listViewUsers.Name = "listViewUsers"
        Me.listViewUsers.Size = New System.Drawing.Size(766, 405)
        Me.listViewUsers.TabIndex = 19
        Me.listViewUsers.UseCompatibleStateImageBehavior = False
        Me.listViewUsers.View = System.Windows.Forms.View.Details
        '
        'colEnrollNumber
        '
        Me.colEnrollNumber.Text = "Enroll Number"
        Me.colEnrollNumber.Width = 120
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 212
        '
        'colPrivilege
        '
        Me.colPrivilege.Text = "Privilege"
        Me.colPrivilege.Width = 142
        '
        'colEnabled
        '
        Me.colEnabled.Text = "Enabled"
        Me.colEnabled.Width = 118
        '
        'contextMenuUserList
        '
        Me.contextMenuUserList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemEditUser, Me.menuItemDeleteUser, Me.menuItemNewUser})
        Me.contextMenuUserList.Name = "contextMenuUserList"
        Me.contextMenuUserList.Size = New System.Drawing.Size(142, 70)
        '
        'menuItemEditUser
        '
        Me.menuItemEditUser.Name = "menuItemEditUser"
        Me.menuItemEditUser.Size = New System.Drawing.Size(141, 22)
        Me.menuItemEditUser.Text = "&Edit User"
        '
        'menuItemDeleteUser
        '
        Me.menuItemDeleteUser.Name = "menuItemDeleteUser"
        Me.menuItemDeleteUser.Size = New System.Drawing.Size(141, 22)
        Me.menuItemDeleteUser.Text = "&Delete User"
        '
        'menuItemNewUser
        '
        Me.menuItemNewUser.Name = "menuItemNewUser"
        Me.menuItemNewUser.Size = New System.Drawing.Size(141, 22)
        Me.menuItemNewUser.Text = "&New User"
        '
        'pictureUsers
        '
        Me.pictureUsers.ErrorImage = My.Resources.Resources.businessmen
        Me.pictureUsers.Image = My.Resources.Resources.businessmen
        Me.pictureUsers.InitialImage = My.Resources.Resources.businessmen
        Me.pictureUsers.Location = New System.Drawing.Point(8, 6)
        Me.pictureUsers.Name = "pictureUsers"
        Me.pictureUsers.Size = New System.Drawing.Size(50, 50)
        Me.pictureUsers.TabIndex = 18
        Me.pictureUsers.TabStop = False
        '
        'labelMain
        '
        Me.labelMain.Location = New System.Drawing.Point(64, 15)
        Me.labelMain.Name = "labelMain"
        Me.labelMain.Size = New System.Drawing.Size(394, 32)
        Me.labelMain.TabIndex = 5
        Me.labelMain.Text = "This form is used to view users setup on your ZK time clock. It can be used to ad" & _
    "d, delete and modify users information and priveleges."
        '
        'tabZKMain
        '
        Me.tabZKMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabZKMain.Controls.Add(Me.tabDevice)
        Me.tabZKMain.Controls.Add(Me.tabUsers)
        Me.tabZKMain.Controls.Add(Me.tabAdministrator)
        Me.tabZKMain.Controls.Add(Me.tabConsole)
        Me.tabZKMain.Enabled = False
        Me.tabZKMain.Location = New System.Drawing.Point(1, 63)
        Me.tabZKMain.Name = "tabZKMain"
        Me.tabZKMain.SelectedIndex = 0
        Me.tabZKMain.Size = New System.Drawing.Size(791, 515)
        Me.tabZKMain.TabIndex = 1
        '
        'tabDevice
        '
        Me.tabDevice.Controls.Add(Me.groupBoxDeviceDetails)
        Me.tabDevice.Controls.Add(Me.groupBoxSetup)
        Me.tabDevice.Location = New System.Drawing.Point(4, 22)
        Me.tabDevice.Name = "tabDevice"
        Me.tabDevice.Size = New System.Drawing.Size(783, 489)
        Me.tabDevice.TabIndex = 1
        Me.tabDevice.Text = "Device"
        Me.tabDevice.UseVisualStyleBackColor = True
        '
        'groupBoxDeviceDetails
        '
        Me.groupBoxDeviceDetails.Controls.Add(Me.lbLine3)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label12)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceUserCapacity)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label13)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceAdministratorActions)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label11)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceAdministrators)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label10)
        Me.groupBoxDeviceDetails.Controls.Add(Me.PictureBox4)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label9)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceRecordsCapacity)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label7)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceFingerprints)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label8)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceFingerprintCapacity)
        Me.groupBoxDeviceDetails.Controls.Add(Me.labelDeviceRecords)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceRecords)
        Me.groupBoxDeviceDetails.Controls.Add(Me.labelDeviceUsers)
        Me.groupBoxDeviceDetails.Controls.Add(Me.PictureBox1)
        Me.groupBoxDeviceDetails.Controls.Add(Me.textDeviceUsers)
        Me.groupBoxDeviceDetails.Controls.Add(Me.Label4)
        Me.groupBoxDeviceDetails.Location = New System.Drawing.Point(398, 13)
        Me.groupBoxDeviceDetails.Name = "groupBoxDeviceDetails"
        Me.groupBoxDeviceDetails.Size = New System.Drawing.Size(364, 455)
        Me.groupBoxDeviceDetails.TabIndex = 12
        Me.groupBoxDeviceDetails.TabStop = False
        Me.groupBoxDeviceDetails.Text = "Details"
        '
        'lbLine3
        '
        Me.lbLine3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbLine3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLine3.Location = New System.Drawing.Point(44, 216)
        Me.lbLine3.Name = "lbLine3"
        Me.lbLine3.Size = New System.Drawing.Size(272, 1)
        Me.lbLine3.TabIndex = 24
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(68, 398)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 13)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "User Capacity"
        '
        'textDeviceUserCapacity
        '
        Me.textDeviceUserCapacity.Location = New System.Drawing.Point(182, 398)
        Me.textDeviceUserCapacity.Name = "textDeviceUserCapacity"
        Me.textDeviceUserCapacity.ReadOnly = True
        Me.textDeviceUserCapacity.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceUserCapacity.TabIndex = 33
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(68, 372)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(105, 13)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Administrator Actions"
        '
        'textDeviceAdministratorActions
        '
        Me.textDeviceAdministratorActions.Location = New System.Drawing.Point(182, 372)
        Me.textDeviceAdministratorActions.Name = "textDeviceAdministratorActions"
        Me.textDeviceAdministratorActions.ReadOnly = True
        Me.textDeviceAdministratorActions.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceAdministratorActions.TabIndex = 31
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(68, 346)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Administrators"
        '
        'textDeviceAdministrators
        '
        Me.textDeviceAdministrators.Location = New System.Drawing.Point(182, 346)
        Me.textDeviceAdministrators.Name = "textDeviceAdministrators"
        Me.textDeviceAdministrators.ReadOnly = True
        Me.textDeviceAdministrators.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceAdministrators.TabIndex = 29
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(71, 258)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(276, 41)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Details of all the current users on the device (Users can be edited from the user" & _
    " tab)"
        '
        'PictureBox4
        '
        Me.PictureBox4.ErrorImage = My.Resources.Resources.businessmen
        Me.PictureBox4.Image = My.Resources.Resources.businessmen
        Me.PictureBox4.InitialImage = My.Resources.Resources.businessmen
        Me.PictureBox4.Location = New System.Drawing.Point(15, 251)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox4.TabIndex = 26
        Me.PictureBox4.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(68, 164)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 13)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Records Capacity"
        '
        'textDeviceRecordsCapacity
        '
        Me.textDeviceRecordsCapacity.Location = New System.Drawing.Point(182, 164)
        Me.textDeviceRecordsCapacity.Name = "textDeviceRecordsCapacity"
        Me.textDeviceRecordsCapacity.ReadOnly = True
        Me.textDeviceRecordsCapacity.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceRecordsCapacity.TabIndex = 23
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(68, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Fingerprints"
        '
        'textDeviceFingerprints
        '
        Me.textDeviceFingerprints.Location = New System.Drawing.Point(182, 112)
        Me.textDeviceFingerprints.Name = "textDeviceFingerprints"
        Me.textDeviceFingerprints.ReadOnly = True
        Me.textDeviceFingerprints.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceFingerprints.TabIndex = 19
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(68, 138)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Fingerprint Capacity"
        '
        'textDeviceFingerprintCapacity
        '
        Me.textDeviceFingerprintCapacity.Location = New System.Drawing.Point(182, 138)
        Me.textDeviceFingerprintCapacity.Name = "textDeviceFingerprintCapacity"
        Me.textDeviceFingerprintCapacity.ReadOnly = True
        Me.textDeviceFingerprintCapacity.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceFingerprintCapacity.TabIndex = 21
        '
        'labelDeviceRecords
        '
        Me.labelDeviceRecords.AutoSize = True
        Me.labelDeviceRecords.Location = New System.Drawing.Point(68, 89)
        Me.labelDeviceRecords.Name = "labelDeviceRecords"
        Me.labelDeviceRecords.Size = New System.Drawing.Size(47, 13)
        Me.labelDeviceRecords.TabIndex = 0
        Me.labelDeviceRecords.Text = "Records"
        '
        'textDeviceRecords
        '
        Me.textDeviceRecords.Location = New System.Drawing.Point(182, 86)
        Me.textDeviceRecords.Name = "textDeviceRecords"
        Me.textDeviceRecords.ReadOnly = True
        Me.textDeviceRecords.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceRecords.TabIndex = 1
        '
        'labelDeviceUsers
        '
        Me.labelDeviceUsers.AutoSize = True
        Me.labelDeviceUsers.Location = New System.Drawing.Point(68, 320)
        Me.labelDeviceUsers.Name = "labelDeviceUsers"
        Me.labelDeviceUsers.Size = New System.Drawing.Size(61, 13)
        Me.labelDeviceUsers.TabIndex = 2
        Me.labelDeviceUsers.Text = "Total Users"
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = My.Resources.Resources.information
        Me.PictureBox1.Image = My.Resources.Resources.information
        Me.PictureBox1.InitialImage = My.Resources.Resources.information
        Me.PictureBox1.Location = New System.Drawing.Point(15, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'textDeviceUsers
        '
        Me.textDeviceUsers.Location = New System.Drawing.Point(182, 320)
        Me.textDeviceUsers.Name = "textDeviceUsers"
        Me.textDeviceUsers.ReadOnly = True
        Me.textDeviceUsers.Size = New System.Drawing.Size(84, 20)
        Me.textDeviceUsers.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(71, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(276, 41)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Details of the current data on the device. Including total time punch records, fi" & _
    "ngerprint templates store and available capacity"
        '
        'groupBoxSetup
        '
        Me.groupBoxSetup.Controls.Add(Me.lbLine2)
        Me.groupBoxSetup.Controls.Add(Me.lbLine1)
        Me.groupBoxSetup.Controls.Add(Me.buttonTimeSynchronise)
        Me.groupBoxSetup.Controls.Add(Me.LabelPClocalTimeInfo)
        Me.groupBoxSetup.Controls.Add(Me.textLocaltime)
        Me.groupBoxSetup.Controls.Add(Me.labelPcDatetime)
        Me.groupBoxSetup.Controls.Add(Me.textDeviceTimezone)
        Me.groupBoxSetup.Controls.Add(Me.Label1)
        Me.groupBoxSetup.Controls.Add(Me.Label2)
        Me.groupBoxSetup.Controls.Add(Me.textDeviceDateTime)
        Me.groupBoxSetup.Controls.Add(Me.Label3)
        Me.groupBoxSetup.Controls.Add(Me.pictureSetup)
        Me.groupBoxSetup.Controls.Add(Me.labelSetup)
        Me.groupBoxSetup.Controls.Add(Me.buttonSetupCancel)
        Me.groupBoxSetup.Controls.Add(Me.buttonSetupSave)
        Me.groupBoxSetup.Controls.Add(Me.labelIPAddress)
        Me.groupBoxSetup.Controls.Add(Me.textBoxIPAddress)
        Me.groupBoxSetup.Controls.Add(Me.labelPort)
        Me.groupBoxSetup.Controls.Add(Me.numericPort)
        Me.groupBoxSetup.Location = New System.Drawing.Point(11, 13)
        Me.groupBoxSetup.Name = "groupBoxSetup"
        Me.groupBoxSetup.Size = New System.Drawing.Size(364, 455)
        Me.groupBoxSetup.TabIndex = 11
        Me.groupBoxSetup.TabStop = False
        Me.groupBoxSetup.Text = "Setup"
        '
        'lbLine2
        '
        Me.lbLine2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbLine2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLine2.Location = New System.Drawing.Point(44, 301)
        Me.lbLine2.Name = "lbLine2"
        Me.lbLine2.Size = New System.Drawing.Size(272, 1)
        Me.lbLine2.TabIndex = 23
        '
        'lbLine1
        '
        Me.lbLine1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbLine1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLine1.Location = New System.Drawing.Point(44, 163)
        Me.lbLine1.Name = "lbLine1"
        Me.lbLine1.Size = New System.Drawing.Size(272, 1)
        Me.lbLine1.TabIndex = 22
        '
        'buttonTimeSynchronise
        '
        Me.buttonTimeSynchronise.Location = New System.Drawing.Point(144, 404)
        Me.buttonTimeSynchronise.Name = "buttonTimeSynchronise"
        Me.buttonTimeSynchronise.Size = New System.Drawing.Size(114, 23)
        Me.buttonTimeSynchronise.TabIndex = 21
        Me.buttonTimeSynchronise.Text = "Synchronise"
        Me.buttonTimeSynchronise.UseVisualStyleBackColor = True
        '
        'LabelPClocalTimeInfo
        '
        Me.LabelPClocalTimeInfo.Location = New System.Drawing.Point(73, 320)
        Me.LabelPClocalTimeInfo.Name = "LabelPClocalTimeInfo"
        Me.LabelPClocalTimeInfo.Size = New System.Drawing.Size(261, 45)
        Me.LabelPClocalTimeInfo.TabIndex = 19
        Me.LabelPClocalTimeInfo.Text = "This is the stores local PC time when the device details were last queried. Synch" & _
    "ronise the devices time with the local time by selecting ""Syncrhonise"""
        '
        'textLocaltime
        '
        Me.textLocaltime.Location = New System.Drawing.Point(144, 378)
        Me.textLocaltime.Name = "textLocaltime"
        Me.textLocaltime.ReadOnly = True
        Me.textLocaltime.Size = New System.Drawing.Size(114, 20)
        Me.textLocaltime.TabIndex = 18
        '
        'labelPcDatetime
        '
        Me.labelPcDatetime.Location = New System.Drawing.Point(73, 381)
        Me.labelPcDatetime.Name = "labelPcDatetime"
        Me.labelPcDatetime.Size = New System.Drawing.Size(65, 23)
        Me.labelPcDatetime.TabIndex = 17
        Me.labelPcDatetime.Text = "Local Time"
        '
        'textDeviceTimezone
        '
        Me.textDeviceTimezone.Location = New System.Drawing.Point(144, 259)
        Me.textDeviceTimezone.Name = "textDeviceTimezone"
        Me.textDeviceTimezone.ReadOnly = True
        Me.textDeviceTimezone.Size = New System.Drawing.Size(114, 20)
        Me.textDeviceTimezone.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(73, 231)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Date && Time"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(73, 262)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Timezone"
        '
        'textDeviceDateTime
        '
        Me.textDeviceDateTime.Location = New System.Drawing.Point(144, 228)
        Me.textDeviceDateTime.Name = "textDeviceDateTime"
        Me.textDeviceDateTime.ReadOnly = True
        Me.textDeviceDateTime.Size = New System.Drawing.Size(114, 20)
        Me.textDeviceDateTime.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(73, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(261, 32)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Details of the timeclock devices current regional settings. Date, time and timezo" & _
    "ne."
        '
        'pictureSetup
        '
        Me.pictureSetup.ErrorImage = My.Resources.Resources.gear
        Me.pictureSetup.Image = My.Resources.Resources.gear
        Me.pictureSetup.InitialImage = My.Resources.Resources.gear
        Me.pictureSetup.Location = New System.Drawing.Point(15, 19)
        Me.pictureSetup.Name = "pictureSetup"
        Me.pictureSetup.Size = New System.Drawing.Size(50, 50)
        Me.pictureSetup.TabIndex = 14
        Me.pictureSetup.TabStop = False
        '
        'labelSetup
        '
        Me.labelSetup.Location = New System.Drawing.Point(73, 28)
        Me.labelSetup.Name = "labelSetup"
        Me.labelSetup.Size = New System.Drawing.Size(261, 32)
        Me.labelSetup.TabIndex = 13
        Me.labelSetup.Text = "Configure the ZK fingerprint devices IP address and Port number (default port # 4" & _
    "370)"
        '
        'buttonSetupCancel
        '
        Me.buttonSetupCancel.Location = New System.Drawing.Point(254, 114)
        Me.buttonSetupCancel.Name = "buttonSetupCancel"
        Me.buttonSetupCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonSetupCancel.TabIndex = 12
        Me.buttonSetupCancel.Text = "&Cancel"
        Me.buttonSetupCancel.UseVisualStyleBackColor = True
        '
        'buttonSetupSave
        '
        Me.buttonSetupSave.Location = New System.Drawing.Point(254, 84)
        Me.buttonSetupSave.Name = "buttonSetupSave"
        Me.buttonSetupSave.Size = New System.Drawing.Size(75, 23)
        Me.buttonSetupSave.TabIndex = 11
        Me.buttonSetupSave.Text = "&Save"
        Me.buttonSetupSave.UseVisualStyleBackColor = True
        '
        'labelIPAddress
        '
        Me.labelIPAddress.AutoSize = True
        Me.labelIPAddress.Location = New System.Drawing.Point(73, 82)
        Me.labelIPAddress.Name = "labelIPAddress"
        Me.labelIPAddress.Size = New System.Drawing.Size(58, 13)
        Me.labelIPAddress.TabIndex = 6
        Me.labelIPAddress.Text = "IP Address"
        '
        'textBoxIPAddress
        '
        Me.textBoxIPAddress.Location = New System.Drawing.Point(144, 84)
        Me.textBoxIPAddress.Mask = "000.000.000.000"
        Me.textBoxIPAddress.Name = "textBoxIPAddress"
        Me.textBoxIPAddress.Size = New System.Drawing.Size(91, 20)
        Me.textBoxIPAddress.TabIndex = 10
        '
        'labelPort
        '
        Me.labelPort.AutoSize = True
        Me.labelPort.Location = New System.Drawing.Point(73, 114)
        Me.labelPort.Name = "labelPort"
        Me.labelPort.Size = New System.Drawing.Size(26, 13)
        Me.labelPort.TabIndex = 7
        Me.labelPort.Text = "Port"
        '
        'numericPort
        '
        Me.numericPort.Location = New System.Drawing.Point(144, 114)
        Me.numericPort.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numericPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numericPort.Name = "numericPort"
        Me.numericPort.Size = New System.Drawing.Size(91, 20)
        Me.numericPort.TabIndex = 9
        Me.numericPort.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'tabAdministrator
        '
        Me.tabAdministrator.Controls.Add(Me.GroupBox2)
        Me.tabAdministrator.Controls.Add(Me.GroupBoxAuthServer)
        Me.tabAdministrator.Location = New System.Drawing.Point(4, 22)
        Me.tabAdministrator.Name = "tabAdministrator"
        Me.tabAdministrator.Size = New System.Drawing.Size(783, 489)
        Me.tabAdministrator.TabIndex = 2
        Me.tabAdministrator.Text = "Administrator"
        Me.tabAdministrator.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelAdministratorPassword)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.textMasterResetPassword)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.textAdministratorRecords)
        Me.GroupBox2.Controls.Add(Me.buttonAdministratorReset)
        Me.GroupBox2.Controls.Add(Me.buttonAdministratorClear)
        Me.GroupBox2.Controls.Add(Me.pictureMaintenance)
        Me.GroupBox2.Controls.Add(Me.labelMaintenanceDescription)
        Me.GroupBox2.Controls.Add(Me.LabelRecordsReset)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(364, 463)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Maintenance"
        '
        'LabelAdministratorPassword
        '
        Me.LabelAdministratorPassword.Location = New System.Drawing.Point(58, 351)
        Me.LabelAdministratorPassword.Name = "LabelAdministratorPassword"
        Me.LabelAdministratorPassword.Size = New System.Drawing.Size(278, 51)
        Me.LabelAdministratorPassword.TabIndex = 25
        Me.LabelAdministratorPassword.Text = "Password authorisation is required for the above actions. Enter the Administrato" & _
    "r password below, then run the specific action"
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(46, 330)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(272, 1)
        Me.Label15.TabIndex = 24
        '
        'textMasterResetPassword
        '
        Me.textMasterResetPassword.Location = New System.Drawing.Point(155, 415)
        Me.textMasterResetPassword.Name = "textMasterResetPassword"
        Me.textMasterResetPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textMasterResetPassword.Size = New System.Drawing.Size(99, 20)
        Me.textMasterResetPassword.TabIndex = 19
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(96, 415)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Password"
        '
        'Label19
        '
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(46, 170)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(272, 1)
        Me.Label19.TabIndex = 23
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(102, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Records"
        '
        'textAdministratorRecords
        '
        Me.textAdministratorRecords.Location = New System.Drawing.Point(155, 107)
        Me.textAdministratorRecords.Name = "textAdministratorRecords"
        Me.textAdministratorRecords.ReadOnly = True
        Me.textAdministratorRecords.Size = New System.Drawing.Size(99, 20)
        Me.textAdministratorRecords.TabIndex = 20
        '
        'buttonAdministratorReset
        '
        Me.buttonAdministratorReset.Location = New System.Drawing.Point(154, 283)
        Me.buttonAdministratorReset.Name = "buttonAdministratorReset"
        Me.buttonAdministratorReset.Size = New System.Drawing.Size(100, 23)
        Me.buttonAdministratorReset.TabIndex = 18
        Me.buttonAdministratorReset.Text = "Master Reset"
        Me.buttonAdministratorReset.UseVisualStyleBackColor = True
        '
        'buttonAdministratorClear
        '
        Me.buttonAdministratorClear.Location = New System.Drawing.Point(155, 133)
        Me.buttonAdministratorClear.Name = "buttonAdministratorClear"
        Me.buttonAdministratorClear.Size = New System.Drawing.Size(99, 23)
        Me.buttonAdministratorClear.TabIndex = 18
        Me.buttonAdministratorClear.Text = "Clear Records"
        Me.buttonAdministratorClear.UseVisualStyleBackColor = True
        '
        'pictureMaintenance
        '
        Me.pictureMaintenance.ErrorImage = My.Resources.Resources.warning
        Me.pictureMaintenance.Image = My.Resources.Resources.warning
        Me.pictureMaintenance.InitialImage = My.Resources.Resources.warning
        Me.pictureMaintenance.Location = New System.Drawing.Point(16, 19)
        Me.pictureMaintenance.Name = "pictureMaintenance"
        Me.pictureMaintenance.Size = New System.Drawing.Size(50, 50)
        Me.pictureMaintenance.TabIndex = 17
        Me.pictureMaintenance.TabStop = False
        '
        'labelMaintenanceDescription
        '
        Me.labelMaintenanceDescription.Location = New System.Drawing.Point(58, 198)
        Me.labelMaintenanceDescription.Name = "labelMaintenanceDescription"
        Me.labelMaintenanceDescription.Size = New System.Drawing.Size(278, 71)
        Me.labelMaintenanceDescription.TabIndex = 17
        Me.labelMaintenanceDescription.Text = "This option will perform a master reset on the device." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WARNING: This includes" & _
    " removing all the existing users and historical time punches (Password authorisa" & _
    "tion required)"
        '
        'LabelRecordsReset
        '
        Me.LabelRecordsReset.Location = New System.Drawing.Point(72, 19)
        Me.LabelRecordsReset.Name = "LabelRecordsReset"
        Me.LabelRecordsReset.Size = New System.Drawing.Size(264, 75)
        Me.LabelRecordsReset.TabIndex = 17
        Me.LabelRecordsReset.Text = "This option will delete all the time and attendance historical records on the dev" & _
    "ice." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WARNING: This will remove any currently op" & _
    "en shifts (Password authorisation required)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GroupBoxAuthServer
        '
        Me.GroupBoxAuthServer.Controls.Add(Me.pictureConsoleSetup)
        Me.GroupBoxAuthServer.Controls.Add(Me.labelConsoleDescription)
        Me.GroupBoxAuthServer.Controls.Add(Me.Button1)
        Me.GroupBoxAuthServer.Controls.Add(Me.Label21)
        Me.GroupBoxAuthServer.Controls.Add(Me.numericConsolePort)
        Me.GroupBoxAuthServer.Controls.Add(Me.textAuthServerIP)
        Me.GroupBoxAuthServer.Controls.Add(Me.Label20)
        Me.GroupBoxAuthServer.Controls.Add(Me.PictureBox5)
        Me.GroupBoxAuthServer.Controls.Add(Me.LabelAuthServerDescription)
        Me.GroupBoxAuthServer.Controls.Add(Me.buttonAuthServerCancel)
        Me.GroupBoxAuthServer.Controls.Add(Me.buttonAuthServerSave)
        Me.GroupBoxAuthServer.Controls.Add(Me.Label17)
        Me.GroupBoxAuthServer.Controls.Add(Me.Label18)
        Me.GroupBoxAuthServer.Controls.Add(Me.numericAuthServerPort)
        Me.GroupBoxAuthServer.Location = New System.Drawing.Point(398, 13)
        Me.GroupBoxAuthServer.Name = "GroupBoxAuthServer"
        Me.GroupBoxAuthServer.Size = New System.Drawing.Size(364, 331)
        Me.GroupBoxAuthServer.TabIndex = 19
        Me.GroupBoxAuthServer.TabStop = False
        Me.GroupBoxAuthServer.Text = "Authorisation Server"
        '
        'textAuthServerIP
        '
        Me.textAuthServerIP.Location = New System.Drawing.Point(146, 82)
        Me.textAuthServerIP.Name = "textAuthServerIP"
        Me.textAuthServerIP.ReadOnly = True
        Me.textAuthServerIP.Size = New System.Drawing.Size(91, 20)
        Me.textAuthServerIP.TabIndex = 24
        '
        'Label20
        '
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(46, 170)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(272, 1)
        Me.Label20.TabIndex = 24
        '
        'PictureBox5
        '
        Me.PictureBox5.ErrorImage = My.Resources.Resources.gear
        Me.PictureBox5.Image = My.Resources.Resources.gear
        Me.PictureBox5.InitialImage = My.Resources.Resources.gear
        Me.PictureBox5.Location = New System.Drawing.Point(17, 19)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox5.TabIndex = 22
        Me.PictureBox5.TabStop = False
        '
        'LabelAuthServerDescription
        '
        Me.LabelAuthServerDescription.Location = New System.Drawing.Point(75, 28)
        Me.LabelAuthServerDescription.Name = "LabelAuthServerDescription"
        Me.LabelAuthServerDescription.Size = New System.Drawing.Size(261, 32)
        Me.LabelAuthServerDescription.TabIndex = 21
        Me.LabelAuthServerDescription.Text = "Configure the port for the ObleTia authorisation server (default port is 9999)" & _
    ""
        '
        'buttonAuthServerCancel
        '
        Me.buttonAuthServerCancel.Location = New System.Drawing.Point(256, 114)
        Me.buttonAuthServerCancel.Name = "buttonAuthServerCancel"
        Me.buttonAuthServerCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonAuthServerCancel.TabIndex = 20
        Me.buttonAuthServerCancel.Text = "&Cancel"
        Me.buttonAuthServerCancel.UseVisualStyleBackColor = True
        '
        'buttonAuthServerSave
        '
        Me.buttonAuthServerSave.Location = New System.Drawing.Point(256, 80)
        Me.buttonAuthServerSave.Name = "buttonAuthServerSave"
        Me.buttonAuthServerSave.Size = New System.Drawing.Size(75, 23)
        Me.buttonAuthServerSave.TabIndex = 19
        Me.buttonAuthServerSave.Text = "&Save"
        Me.buttonAuthServerSave.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(75, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(58, 13)
        Me.Label17.TabIndex = 15
        Me.Label17.Text = "IP Address"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(75, 114)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(26, 13)
        Me.Label18.TabIndex = 16
        Me.Label18.Text = "Port"
        '
        'numericAuthServerPort
        '
        Me.numericAuthServerPort.Location = New System.Drawing.Point(146, 114)
        Me.numericAuthServerPort.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numericAuthServerPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numericAuthServerPort.Name = "numericAuthServerPort"
        Me.numericAuthServerPort.Size = New System.Drawing.Size(91, 20)
        Me.numericAuthServerPort.TabIndex = 17
        Me.numericAuthServerPort.Value = New Decimal(New Integer() {9999, 0, 0, 0})
        '
        'pictureBoxStatus
        '
        Me.pictureBoxStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pictureBoxStatus.ErrorImage = My.Resources.Resources.gear_error
        Me.pictureBoxStatus.Image = My.Resources.Resources.gear_connection
        Me.pictureBoxStatus.InitialImage = My.Resources.Resources.gear_connection
        Me.pictureBoxStatus.Location = New System.Drawing.Point(735, 29)
        Me.pictureBoxStatus.Name = "pictureBoxStatus"
        Me.pictureBoxStatus.Size = New System.Drawing.Size(50, 50)
        Me.pictureBoxStatus.TabIndex = 4
        Me.pictureBoxStatus.TabStop = False
        '
        'timerConnectionTimeout
        '
        Me.timerConnectionTimeout.Interval = 1000
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 38)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Password"
        '
        'textLoginPassword
        '
        Me.textLoginPassword.Location = New System.Drawing.Point(74, 34)
        Me.textLoginPassword.Name = "textLoginPassword"
        Me.textLoginPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textLoginPassword.Size = New System.Drawing.Size(88, 20)
        Me.textLoginPassword.TabIndex = 1
        '
        'ButtonLogin
        '
        Me.ButtonLogin.Location = New System.Drawing.Point(171, 33)
        Me.ButtonLogin.Name = "ButtonLogin"
        Me.ButtonLogin.Size = New System.Drawing.Size(75, 23)
        Me.ButtonLogin.TabIndex = 2
        Me.ButtonLogin.Text = "Login"
        Me.ButtonLogin.UseVisualStyleBackColor = True
        '
        'timerAuthorisation
        '
        Me.timerAuthorisation.Interval = 1000
        '
        'labelAuthorisationTimeout
        '
        Me.labelAuthorisationTimeout.AutoSize = True
        Me.labelAuthorisationTimeout.ForeColor = System.Drawing.Color.Red
        Me.labelAuthorisationTimeout.Location = New System.Drawing.Point(252, 38)
        Me.labelAuthorisationTimeout.Name = "labelAuthorisationTimeout"
        Me.labelAuthorisationTimeout.Size = New System.Drawing.Size(79, 13)
        Me.labelAuthorisationTimeout.TabIndex = 5
        Me.labelAuthorisationTimeout.Text = "Login timed out"
        Me.labelAuthorisationTimeout.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(256, 283)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 27
        Me.Button1.Text = "&Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(75, 283)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(26, 13)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "Port"
        '
        'numericConsolePort
        '
        Me.numericConsolePort.Location = New System.Drawing.Point(146, 283)
        Me.numericConsolePort.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numericConsolePort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numericConsolePort.Name = "numericConsolePort"
        Me.numericConsolePort.Size = New System.Drawing.Size(91, 20)
        Me.numericConsolePort.TabIndex = 26
        Me.numericConsolePort.Value = New Decimal(New Integer() {9998, 0, 0, 0})
        '
        'labelConsoleDescription
        '
        Me.labelConsoleDescription.Location = New System.Drawing.Point(75, 207)
        Me.labelConsoleDescription.Name = "labelConsoleDescription"
        Me.labelConsoleDescription.Size = New System.Drawing.Size(261, 62)
        Me.labelConsoleDescription.TabIndex = 28
        Me.labelConsoleDescription.Text = "Configure the port for debugging the ZK device firmware (default port is 9998). A" & _
    "dministrator access is required to run the console debug application"
        '
        'tabConsole
        '
        Me.tabConsole.Controls.Add(Me.pictureConsole)
        Me.tabConsole.Controls.Add(Me.labelConsole)
        Me.tabConsole.Controls.Add(Me.textConsoleDebug)
        Me.tabConsole.Location = New System.Drawing.Point(4, 22)
        Me.tabConsole.Name = "tabConsole"
        Me.tabConsole.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConsole.Size = New System.Drawing.Size(783, 489)
        Me.tabConsole.TabIndex = 3
        Me.tabConsole.Text = "Console"
        Me.tabConsole.UseVisualStyleBackColor = True
        '
        'textConsoleDebug
        '
        Me.textConsoleDebug.Location = New System.Drawing.Point(9, 77)
        Me.textConsoleDebug.Multiline = True
        Me.textConsoleDebug.Name = "textConsoleDebug"
        Me.textConsoleDebug.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.textConsoleDebug.Size = New System.Drawing.Size(766, 406)
        Me.textConsoleDebug.TabIndex = 0
        Me.textConsoleDebug.WordWrap = False
        '
        'pictureConsole
        '
        Me.pictureConsole.ErrorImage = My.Resources.Resources.information
        Me.pictureConsole.Image = My.Resources.Resources.information
        Me.pictureConsole.InitialImage = My.Resources.Resources.information
        Me.pictureConsole.Location = New System.Drawing.Point(8, 6)
        Me.pictureConsole.Name = "pictureConsole"
        Me.pictureConsole.Size = New System.Drawing.Size(50, 50)
        Me.pictureConsole.TabIndex = 20
        Me.pictureConsole.TabStop = False
        '
        'labelConsole
        '
        Me.labelConsole.Location = New System.Drawing.Point(64, 15)
        Me.labelConsole.Name = "labelConsole"
        Me.labelConsole.Size = New System.Drawing.Size(394, 41)
        Me.labelConsole.TabIndex = 19
        Me.labelConsole.Text = "This section allows you to connect to the ZK fingerprint device console for debu" & _
    "gging. It shows you in depth information on the steps the device uses goes throu" & _
    "gh for authorising a user time punch"
        '
        'pictureConsoleSetup
        '
        Me.pictureConsoleSetup.ErrorImage = My.Resources.Resources.information
        Me.pictureConsoleSetup.Image = My.Resources.Resources.information
        Me.pictureConsoleSetup.InitialImage = My.Resources.Resources.information
        Me.pictureConsoleSetup.Location = New System.Drawing.Point(17, 198)
        Me.pictureConsoleSetup.Name = "pictureConsoleSetup"
        Me.pictureConsoleSetup.Size = New System.Drawing.Size(50, 50)
        Me.pictureConsoleSetup.TabIndex = 29
        Me.pictureConsoleSetup.TabStop = False
        '
        'zkUsersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(791, 599)
        Me.Controls.Add(Me.pictureBoxStatus)
        Me.Controls.Add(Me.ButtonConnect)
        Me.Controls.Add(Me.statusZKMain)
        Me.Controls.Add(Me.labelAuthorisationTimeout)
        Me.Controls.Add(Me.menuZKMain)
        Me.Controls.Add(Me.textLoginPassword)
        Me.Controls.Add(Me.tabZKMain)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ButtonLogin)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.menuZKMain
        Me.MinimumSize = New System.Drawing.Size(799, 633)
        Me.Name = "zkUsersForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZK Time Clock"
        Me.menuZKMain.ResumeLayout(False)
        Me.menuZKMain.PerformLayout()
        Me.statusZKMain.ResumeLayout(False)
        Me.statusZKMain.PerformLayout()
        Me.tabUsers.ResumeLayout(False)
        Me.contextMenuUserList.ResumeLayout(False)
        CType(Me.pictureUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabZKMain.ResumeLayout(False)
        Me.tabDevice.ResumeLayout(False)
        Me.groupBoxDeviceDetails.ResumeLayout(False)
        Me.groupBoxDeviceDetails.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBoxSetup.ResumeLayout(False)
        Me.groupBoxSetup.PerformLayout()
        CType(Me.pictureSetup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAdministrator.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.pictureMaintenance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxAuthServer.ResumeLayout(False)
        Me.GroupBoxAuthServer.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericAuthServerPort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureBoxStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numericConsolePort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConsole.ResumeLayout(False)
        Me.tabConsole.PerformLayout()
        CType(Me.pictureConsole, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureConsoleSetup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents menuZKMain As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusZKMain As System.Windows.Forms.StatusStrip
    Friend WithEvents ButtonConnect As System.Windows.Forms.Button
    Friend WithEvents tabUsers As System.Windows.Forms.TabPage
    Friend WithEvents tabZKMain As System.Windows.Forms.TabControl
    Friend WithEvents pictureBoxStatus As System.Windows.Forms.PictureBox
    Friend WithEvents tabDevice As System.Windows.Forms.TabPage
    Friend WithEvents groupBoxSetup As System.Windows.Forms.GroupBox
    Friend WithEvents buttonSetupSave As System.Windows.Forms.Button
    Friend WithEvents labelIPAddress As System.Windows.Forms.Label
    Friend WithEvents textBoxIPAddress As System.Windows.Forms.MaskedTextBox
    Friend WithEvents labelPort As System.Windows.Forms.Label
    Friend WithEvents numericPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents buttonSetupCancel As System.Windows.Forms.Button
    Friend WithEvents labelSetup As System.Windows.Forms.Label
    Friend WithEvents pictureSetup As System.Windows.Forms.PictureBox
    Friend WithEvents menuGroupUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemGetUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents groupBoxDeviceDetails As System.Windows.Forms.GroupBox
    Friend WithEvents textDeviceTimezone As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents textDeviceDateTime As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents textDeviceUsers As System.Windows.Forms.TextBox
    Friend WithEvents labelDeviceUsers As System.Windows.Forms.Label
    Friend WithEvents textDeviceRecords As System.Windows.Forms.TextBox
    Friend WithEvents labelDeviceRecords As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents menuGroupDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemDisconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents progressConnectTimeout As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents timerConnectionTimeout As System.Windows.Forms.Timer
    Friend WithEvents menuItemAddUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents labelMain As System.Windows.Forms.Label
    Friend WithEvents statusTimeout As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pictureUsers As System.Windows.Forms.PictureBox
    Friend WithEvents textLocaltime As System.Windows.Forms.TextBox
    Friend WithEvents labelPcDatetime As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents textDeviceFingerprints As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents textDeviceFingerprintCapacity As System.Windows.Forms.TextBox
    Friend WithEvents LabelPClocalTimeInfo As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents textDeviceAdministrators As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents textDeviceRecordsCapacity As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents textDeviceUserCapacity As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents textDeviceAdministratorActions As System.Windows.Forms.TextBox
    Friend WithEvents buttonTimeSynchronise As System.Windows.Forms.Button
    Friend WithEvents listViewUsers As System.Windows.Forms.ListView
    Friend WithEvents colEnrollNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPrivilege As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEnabled As System.Windows.Forms.ColumnHeader
    Friend WithEvents menuItemCancelUserChanges As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemUploadUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextMenuUserList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuItemEditUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemDeleteUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonLogin As System.Windows.Forms.Button
    Friend WithEvents textLoginPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents timerAuthorisation As System.Windows.Forms.Timer
    Friend WithEvents tabAdministrator As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxAuthServer As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents buttonAdministratorReset As System.Windows.Forms.Button
    Friend WithEvents pictureMaintenance As System.Windows.Forms.PictureBox
    Friend WithEvents labelMaintenanceDescription As System.Windows.Forms.Label
    Friend WithEvents textMasterResetPassword As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents buttonAdministratorClear As System.Windows.Forms.Button
    Friend WithEvents LabelRecordsReset As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents textAdministratorRecords As System.Windows.Forms.TextBox
    Friend WithEvents menuItemGetDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents labelAuthorisationTimeout As System.Windows.Forms.Label
    Friend WithEvents lbLine1 As System.Windows.Forms.Label
    Friend WithEvents lbLine3 As System.Windows.Forms.Label
    Friend WithEvents lbLine2 As System.Windows.Forms.Label
    Friend WithEvents menuItemNewUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelAuthServerDescription As System.Windows.Forms.Label
    Friend WithEvents buttonAuthServerCancel As System.Windows.Forms.Button
    Friend WithEvents buttonAuthServerSave As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents numericAuthServerPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents textAuthServerIP As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents LabelAdministratorPassword As System.Windows.Forms.Label
    Friend WithEvents labelConsoleDescription As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents numericConsolePort As System.Windows.Forms.NumericUpDown
    Friend WithEvents tabConsole As System.Windows.Forms.TabPage
    Friend WithEvents textConsoleDebug As System.Windows.Forms.TextBox
    Friend WithEvents pictureConsole As System.Windows.Forms.PictureBox
    Friend WithEvents labelConsole As System.Windows.Forms.Label
    Friend WithEvents pictureConsoleSetup As System.Windows.Forms.PictureBox

End Class
