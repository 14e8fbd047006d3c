Imports DPFP.Capture

Namespace EasyClock
Partial Class UserClock
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserClock))
        Me.PanelUserPass = New System.Windows.Forms.Panel()
        Me.PanelUserLogin = New System.Windows.Forms.Panel()
        Me.LabelUserName = New System.Windows.Forms.Label()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.TextBoxPassword = New System.Windows.Forms.TextBox()
        Me.LabelPassword = New System.Windows.Forms.Label()
        Me.ComboBoxUserList = New System.Windows.Forms.ComboBox()
        Me.PictureBoxUserImage = New System.Windows.Forms.PictureBox()
        Me.PanelEmployeeID = New System.Windows.Forms.Panel()
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.TextBoxEmployeeNumber = New System.Windows.Forms.TextBox()
        Me.LabelEmployeeId = New System.Windows.Forms.Label()
        Me.LabelLoginHelp = New System.Windows.Forms.Label()
        Me.PanelJobCode = New System.Windows.Forms.Panel()
        Me.LabelJobHelp = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBoxJobCode = New System.Windows.Forms.ComboBox()
        Me.LabelJobCode = New System.Windows.Forms.Label()
        Me.GroupBoxClockInOut = New System.Windows.Forms.GroupBox()
        Me.PanelJobRole = New System.Windows.Forms.Panel()
        Me.ComboBoxRole = New System.Windows.Forms.ComboBox()
        Me.LabelRole = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.ComboBoxJob = New System.Windows.Forms.ComboBox()
        Me.LabelJob = New System.Windows.Forms.Label()
        Me.PanelStartEndButtons = New System.Windows.Forms.Panel()
        Me.PanelRestPause = New System.Windows.Forms.Panel()
        Me.ButtonRestPause = New System.Windows.Forms.Button()
        Me.PanelBreaks = New System.Windows.Forms.Panel()
        Me.ButtonStartBreak = New System.Windows.Forms.Button()
        Me.ButtonEndBreak = New System.Windows.Forms.Button()
        Me.PanelMessages = New System.Windows.Forms.Panel()
        Me.LabelDisplayDetails = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonStartShift = New System.Windows.Forms.Button()
        Me.ButtonEndShift = New System.Windows.Forms.Button()
        Me.lbLine1 = New System.Windows.Forms.Label()
        Me.tabControlMain = New System.Windows.Forms.TabControl()
        Me.tabTimePunch = New System.Windows.Forms.TabPage()
        Me.tabUsers = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ListViewUsers = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStripUsers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EnrollFingerprintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteFingerprintDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextBoxUserListDescription = New System.Windows.Forms.TextBox()
        Me.PictureBoxUserList = New System.Windows.Forms.PictureBox()
        Me.ButtonRefreshUsers = New System.Windows.Forms.Button()
        Me.tabHistory = New System.Windows.Forms.TabPage()
        Me.LabelHistoryHelp = New System.Windows.Forms.Label()
        Me.PictureBoxHistory = New System.Windows.Forms.PictureBox()
        Me.ButtonRefreshHistory = New System.Windows.Forms.Button()
        Me.ListViewHistory = New System.Windows.Forms.ListView()
        Me.colUser = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colStartShift = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colEndShift = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colJob = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tpDiagnostics = New System.Windows.Forms.TabPage()
        Me.gbSignalR = New System.Windows.Forms.GroupBox()
        Me.lblSignalRConnectionStatus = New System.Windows.Forms.Label()
        Me.lblSignalRUrl = New System.Windows.Forms.Label()
        Me.lblConnectionStatusHeading = New System.Windows.Forms.Label()
        Me.lblSignalRUrlHeading = New System.Windows.Forms.Label()
        Me.TimerDisplayReset = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSecond = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBoxDateTime = New System.Windows.Forms.GroupBox()
        Me.pbSignalRState = New System.Windows.Forms.PictureBox()
        Me.LabelHeader = New System.Windows.Forms.Label()
        Me.TextBoxTime = New System.Windows.Forms.TextBox()
        Me.TimerEmployeeRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerCheckSignalRConnection = New System.Windows.Forms.Timer(Me.components)
        Me.PanelUserPass.SuspendLayout()
        Me.PanelUserLogin.SuspendLayout()
        CType(Me.PictureBoxUserImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEmployeeID.SuspendLayout()
        Me.PanelJobCode.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxClockInOut.SuspendLayout()
        Me.PanelJobRole.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelStartEndButtons.SuspendLayout()
        Me.PanelRestPause.SuspendLayout()
        Me.PanelBreaks.SuspendLayout()
        Me.PanelMessages.SuspendLayout()
        Me.tabControlMain.SuspendLayout()
        Me.tabTimePunch.SuspendLayout()
        Me.tabUsers.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ContextMenuStripUsers.SuspendLayout()
        CType(Me.PictureBoxUserList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHistory.SuspendLayout()
        CType(Me.PictureBoxHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDiagnostics.SuspendLayout()
        Me.gbSignalR.SuspendLayout()
        Me.GroupBoxDateTime.SuspendLayout()
        CType(Me.pbSignalRState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelUserPass
        '
        Me.PanelUserPass.Controls.Add(Me.PanelUserLogin)
        Me.PanelUserPass.Controls.Add(Me.PictureBoxUserImage)
        Me.PanelUserPass.Controls.Add(Me.PanelEmployeeID)
        Me.PanelUserPass.Controls.Add(Me.LabelLoginHelp)
        Me.PanelUserPass.Location = New System.Drawing.Point(22, 20)
        Me.PanelUserPass.Name = "PanelUserPass"
        Me.PanelUserPass.Size = New System.Drawing.Size(440, 165)
        Me.PanelUserPass.TabIndex = 0
        '
        'PanelUserLogin
        '
        Me.PanelUserLogin.Controls.Add(Me.LabelUserName)
        Me.PanelUserLogin.Controls.Add(Me.TextBoxUserName)
        Me.PanelUserLogin.Controls.Add(Me.TextBoxPassword)
        Me.PanelUserLogin.Controls.Add(Me.LabelPassword)
        Me.PanelUserLogin.Controls.Add(Me.ComboBoxUserList)
        Me.PanelUserLogin.Location = New System.Drawing.Point(18, 80)
        Me.PanelUserLogin.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelUserLogin.Name = "PanelUserLogin"
        Me.PanelUserLogin.Size = New System.Drawing.Size(374, 73)
        Me.PanelUserLogin.TabIndex = 10
        '
        'LabelUserName
        '
        Me.LabelUserName.AutoSize = True
        Me.LabelUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUserName.Location = New System.Drawing.Point(58, 11)
        Me.LabelUserName.Name = "LabelUserName"
        Me.LabelUserName.Size = New System.Drawing.Size(77, 16)
        Me.LabelUserName.TabIndex = 2
        Me.LabelUserName.Text = "User Name"
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxUserName.Location = New System.Drawing.Point(153, 6)
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.Size = New System.Drawing.Size(188, 26)
        Me.TextBoxUserName.TabIndex = 0
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxPassword.Location = New System.Drawing.Point(153, 45)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPassword.Size = New System.Drawing.Size(188, 26)
        Me.TextBoxPassword.TabIndex = 1
        '
        'LabelPassword
        '
        Me.LabelPassword.AutoSize = True
        Me.LabelPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPassword.Location = New System.Drawing.Point(58, 50)
        Me.LabelPassword.Name = "LabelPassword"
        Me.LabelPassword.Size = New System.Drawing.Size(68, 16)
        Me.LabelPassword.TabIndex = 3
        Me.LabelPassword.Text = "Password"
        '
        'ComboBoxUserList
        '
        Me.ComboBoxUserList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUserList.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxUserList.FormattingEnabled = True
        Me.ComboBoxUserList.Location = New System.Drawing.Point(153, 6)
        Me.ComboBoxUserList.Name = "ComboBoxUserList"
        Me.ComboBoxUserList.Size = New System.Drawing.Size(188, 28)
        Me.ComboBoxUserList.TabIndex = 6
        Me.ComboBoxUserList.Visible = False
        '
        'PictureBoxUserImage
        '
        Me.PictureBoxUserImage.ErrorImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.businessmen
        Me.PictureBoxUserImage.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.businessmen
        Me.PictureBoxUserImage.InitialImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.businessmen
        Me.PictureBoxUserImage.Location = New System.Drawing.Point(3, 3)
        Me.PictureBoxUserImage.Name = "PictureBoxUserImage"
        Me.PictureBoxUserImage.Size = New System.Drawing.Size(49, 54)
        Me.PictureBoxUserImage.TabIndex = 4
        Me.PictureBoxUserImage.TabStop = False
        '
        'PanelEmployeeID
        '
        Me.PanelEmployeeID.Controls.Add(Me.ButtonSearch)
        Me.PanelEmployeeID.Controls.Add(Me.TextBoxEmployeeNumber)
        Me.PanelEmployeeID.Controls.Add(Me.LabelEmployeeId)
        Me.PanelEmployeeID.Location = New System.Drawing.Point(18, 43)
        Me.PanelEmployeeID.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelEmployeeID.Name = "PanelEmployeeID"
        Me.PanelEmployeeID.Size = New System.Drawing.Size(374, 37)
        Me.PanelEmployeeID.TabIndex = 9
        '
        'ButtonSearch
        '
        Me.ButtonSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSearch.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonSearch.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.search24x24
        Me.ButtonSearch.Location = New System.Drawing.Point(346, 2)
        Me.ButtonSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(26, 25)
        Me.ButtonSearch.TabIndex = 11
        Me.ButtonSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ButtonSearch.UseVisualStyleBackColor = True
        '
        'TextBoxEmployeeNumber
        '
        Me.TextBoxEmployeeNumber.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxEmployeeNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxEmployeeNumber.Location = New System.Drawing.Point(154, 3)
        Me.TextBoxEmployeeNumber.Name = "TextBoxEmployeeNumber"
        Me.TextBoxEmployeeNumber.Size = New System.Drawing.Size(188, 26)
        Me.TextBoxEmployeeNumber.TabIndex = 10
        '
        'LabelEmployeeId
        '
        Me.LabelEmployeeId.AutoSize = True
        Me.LabelEmployeeId.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEmployeeId.Location = New System.Drawing.Point(58, 9)
        Me.LabelEmployeeId.Name = "LabelEmployeeId"
        Me.LabelEmployeeId.Size = New System.Drawing.Size(94, 16)
        Me.LabelEmployeeId.TabIndex = 9
        Me.LabelEmployeeId.Text = "Employee No."
        '
        'LabelLoginHelp
        '
        Me.LabelLoginHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLoginHelp.Location = New System.Drawing.Point(80, 13)
        Me.LabelLoginHelp.Name = "LabelLoginHelp"
        Me.LabelLoginHelp.Size = New System.Drawing.Size(301, 44)
        Me.LabelLoginHelp.TabIndex = 5
        Me.LabelLoginHelp.Text = "Enter your user name and password. Then select whether you are starting or ending" & _
            " your shift"
        '
        'PanelJobCode
        '
        Me.PanelJobCode.Controls.Add(Me.LabelJobHelp)
        Me.PanelJobCode.Controls.Add(Me.PictureBox1)
        Me.PanelJobCode.Controls.Add(Me.ComboBoxJobCode)
        Me.PanelJobCode.Controls.Add(Me.LabelJobCode)
        Me.PanelJobCode.Location = New System.Drawing.Point(22, 192)
        Me.PanelJobCode.Name = "PanelJobCode"
        Me.PanelJobCode.Size = New System.Drawing.Size(440, 101)
        Me.PanelJobCode.TabIndex = 1
        '
        'LabelJobHelp
        '
        Me.LabelJobHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelJobHelp.Location = New System.Drawing.Point(80, 8)
        Me.LabelJobHelp.Name = "LabelJobHelp"
        Me.LabelJobHelp.Size = New System.Drawing.Size(301, 44)
        Me.LabelJobHelp.TabIndex = 6
        Me.LabelJobHelp.Text = "If you are starting your shift, select your job from the list below. If you are en" & _
            "ding your shift you do not need to select a job"
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.cashier
        Me.PictureBox1.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.cashier
        Me.PictureBox1.InitialImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.cashier
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 54)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'ComboBoxJobCode
        '
        Me.ComboBoxJobCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxJobCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxJobCode.FormattingEnabled = True
        Me.ComboBoxJobCode.Location = New System.Drawing.Point(172, 64)
        Me.ComboBoxJobCode.Name = "ComboBoxJobCode"
        Me.ComboBoxJobCode.Size = New System.Drawing.Size(188, 24)
        Me.ComboBoxJobCode.TabIndex = 6
        '
        'LabelJobCode
        '
        Me.LabelJobCode.AutoSize = True
        Me.LabelJobCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelJobCode.Location = New System.Drawing.Point(78, 64)
        Me.LabelJobCode.Name = "LabelJobCode"
        Me.LabelJobCode.Size = New System.Drawing.Size(67, 16)
        Me.LabelJobCode.TabIndex = 4
        Me.LabelJobCode.Text = "Job Code"
        '
        'GroupBoxClockInOut
        '
        Me.GroupBoxClockInOut.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxClockInOut.Controls.Add(Me.PanelJobRole)
        Me.GroupBoxClockInOut.Controls.Add(Me.PanelStartEndButtons)
        Me.GroupBoxClockInOut.Controls.Add(Me.lbLine1)
        Me.GroupBoxClockInOut.Controls.Add(Me.PanelUserPass)
        Me.GroupBoxClockInOut.Controls.Add(Me.PanelJobCode)
        Me.GroupBoxClockInOut.Location = New System.Drawing.Point(8, 10)
        Me.GroupBoxClockInOut.Name = "GroupBoxClockInOut"
        Me.GroupBoxClockInOut.Size = New System.Drawing.Size(522, 774)
        Me.GroupBoxClockInOut.TabIndex = 2
        Me.GroupBoxClockInOut.TabStop = False
        '
        'PanelJobRole
        '
        Me.PanelJobRole.Controls.Add(Me.ComboBoxRole)
        Me.PanelJobRole.Controls.Add(Me.LabelRole)
        Me.PanelJobRole.Controls.Add(Me.Label2)
        Me.PanelJobRole.Controls.Add(Me.PictureBox2)
        Me.PanelJobRole.Controls.Add(Me.ComboBoxJob)
        Me.PanelJobRole.Controls.Add(Me.LabelJob)
        Me.PanelJobRole.Location = New System.Drawing.Point(22, 294)
        Me.PanelJobRole.Name = "PanelJobRole"
        Me.PanelJobRole.Size = New System.Drawing.Size(440, 127)
        Me.PanelJobRole.TabIndex = 7
        '
        'ComboBoxRole
        '
        Me.ComboBoxRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRole.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxRole.FormattingEnabled = True
        Me.ComboBoxRole.Location = New System.Drawing.Point(171, 95)
        Me.ComboBoxRole.Name = "ComboBoxRole"
        Me.ComboBoxRole.Size = New System.Drawing.Size(188, 24)
        Me.ComboBoxRole.TabIndex = 8
        '
        'LabelRole
        '
        Me.LabelRole.AutoSize = True
        Me.LabelRole.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRole.Location = New System.Drawing.Point(77, 95)
        Me.LabelRole.Name = "LabelRole"
        Me.LabelRole.Size = New System.Drawing.Size(37, 16)
        Me.LabelRole.TabIndex = 7
        Me.LabelRole.Text = "Role"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(80, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(301, 44)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "If you are starting your shift, select your job and role from the list below. If " & _
            "you are ending your shift you do not need to select a job or role"
        '
        'PictureBox2
        '
        Me.PictureBox2.ErrorImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.cashier
        Me.PictureBox2.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.cashier
        Me.PictureBox2.InitialImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.cashier
        Me.PictureBox2.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(64, 54)
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'ComboBoxJob
        '
        Me.ComboBoxJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxJob.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxJob.FormattingEnabled = True
        Me.ComboBoxJob.Location = New System.Drawing.Point(172, 64)
        Me.ComboBoxJob.Name = "ComboBoxJob"
        Me.ComboBoxJob.Size = New System.Drawing.Size(188, 24)
        Me.ComboBoxJob.TabIndex = 6
        '
        'LabelJob
        '
        Me.LabelJob.AutoSize = True
        Me.LabelJob.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelJob.Location = New System.Drawing.Point(78, 64)
        Me.LabelJob.Name = "LabelJob"
        Me.LabelJob.Size = New System.Drawing.Size(31, 16)
        Me.LabelJob.TabIndex = 4
        Me.LabelJob.Text = "Job"
        '
        'PanelStartEndButtons
        '
        Me.PanelStartEndButtons.Controls.Add(Me.PanelRestPause)
        Me.PanelStartEndButtons.Controls.Add(Me.PanelBreaks)
        Me.PanelStartEndButtons.Controls.Add(Me.PanelMessages)
        Me.PanelStartEndButtons.Controls.Add(Me.ButtonStartShift)
        Me.PanelStartEndButtons.Controls.Add(Me.ButtonEndShift)
        Me.PanelStartEndButtons.Location = New System.Drawing.Point(21, 422)
        Me.PanelStartEndButtons.Name = "PanelStartEndButtons"
        Me.PanelStartEndButtons.Size = New System.Drawing.Size(440, 281)
        Me.PanelStartEndButtons.TabIndex = 28
        '
        'PanelRestPause
        '
        Me.PanelRestPause.Controls.Add(Me.ButtonRestPause)
        Me.PanelRestPause.Location = New System.Drawing.Point(0, 100)
        Me.PanelRestPause.Name = "PanelRestPause"
        Me.PanelRestPause.Size = New System.Drawing.Size(440, 53)
        Me.PanelRestPause.TabIndex = 32
        '
        'ButtonRestPause
        '
        Me.ButtonRestPause.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRestPause.Location = New System.Drawing.Point(80, 5)
        Me.ButtonRestPause.Name = "ButtonRestPause"
        Me.ButtonRestPause.Size = New System.Drawing.Size(137, 45)
        Me.ButtonRestPause.TabIndex = 29
        Me.ButtonRestPause.Text = "Rest Pause"
        Me.ButtonRestPause.UseVisualStyleBackColor = True
        '
        'PanelBreaks
        '
        Me.PanelBreaks.Controls.Add(Me.ButtonStartBreak)
        Me.PanelBreaks.Controls.Add(Me.ButtonEndBreak)
        Me.PanelBreaks.Location = New System.Drawing.Point(0, 49)
        Me.PanelBreaks.Name = "PanelBreaks"
        Me.PanelBreaks.Size = New System.Drawing.Size(440, 50)
        Me.PanelBreaks.TabIndex = 31
        '
        'ButtonStartBreak
        '
        Me.ButtonStartBreak.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStartBreak.Location = New System.Drawing.Point(80, 5)
        Me.ButtonStartBreak.Name = "ButtonStartBreak"
        Me.ButtonStartBreak.Size = New System.Drawing.Size(137, 45)
        Me.ButtonStartBreak.TabIndex = 29
        Me.ButtonStartBreak.Text = "Start Break"
        Me.ButtonStartBreak.UseVisualStyleBackColor = True
        '
        'ButtonEndBreak
        '
        Me.ButtonEndBreak.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonEndBreak.Location = New System.Drawing.Point(223, 5)
        Me.ButtonEndBreak.Name = "ButtonEndBreak"
        Me.ButtonEndBreak.Size = New System.Drawing.Size(137, 45)
        Me.ButtonEndBreak.TabIndex = 30
        Me.ButtonEndBreak.Text = "End Break"
        Me.ButtonEndBreak.UseVisualStyleBackColor = True
        '
        'PanelMessages
        '
        Me.PanelMessages.Controls.Add(Me.LabelDisplayDetails)
        Me.PanelMessages.Controls.Add(Me.Label1)
        Me.PanelMessages.Location = New System.Drawing.Point(0, 156)
        Me.PanelMessages.Name = "PanelMessages"
        Me.PanelMessages.Size = New System.Drawing.Size(440, 125)
        Me.PanelMessages.TabIndex = 28
        '
        'LabelDisplayDetails
        '
        Me.LabelDisplayDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelDisplayDetails.Location = New System.Drawing.Point(3, 28)
        Me.LabelDisplayDetails.Name = "LabelDisplayDetails"
        Me.LabelDisplayDetails.Size = New System.Drawing.Size(432, 91)
        Me.LabelDisplayDetails.TabIndex = 27
        Me.LabelDisplayDetails.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(19, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 1)
        Me.Label1.TabIndex = 26
        '
        'ButtonStartShift
        '
        Me.ButtonStartShift.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStartShift.Location = New System.Drawing.Point(80, 3)
        Me.ButtonStartShift.Name = "ButtonStartShift"
        Me.ButtonStartShift.Size = New System.Drawing.Size(137, 45)
        Me.ButtonStartShift.TabIndex = 24
        Me.ButtonStartShift.Text = "Start Shift"
        Me.ButtonStartShift.UseVisualStyleBackColor = True
        '
        'ButtonEndShift
        '
        Me.ButtonEndShift.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonEndShift.Location = New System.Drawing.Point(223, 3)
        Me.ButtonEndShift.Name = "ButtonEndShift"
        Me.ButtonEndShift.Size = New System.Drawing.Size(137, 45)
        Me.ButtonEndShift.TabIndex = 25
        Me.ButtonEndShift.Text = "End Shift"
        Me.ButtonEndShift.UseVisualStyleBackColor = True
        '
        'lbLine1
        '
        Me.lbLine1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbLine1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLine1.Location = New System.Drawing.Point(40, 188)
        Me.lbLine1.Name = "lbLine1"
        Me.lbLine1.Size = New System.Drawing.Size(400, 1)
        Me.lbLine1.TabIndex = 23
        '
        'tabControlMain
        '
        Me.tabControlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControlMain.Controls.Add(Me.tabTimePunch)
        Me.tabControlMain.Controls.Add(Me.tabUsers)
        Me.tabControlMain.Controls.Add(Me.tabHistory)
        Me.tabControlMain.Controls.Add(Me.tpDiagnostics)
        Me.tabControlMain.Location = New System.Drawing.Point(0, 55)
        Me.tabControlMain.Name = "tabControlMain"
        Me.tabControlMain.SelectedIndex = 0
        Me.tabControlMain.Size = New System.Drawing.Size(542, 889)
        Me.tabControlMain.TabIndex = 3
        '
        'tabTimePunch
        '
        Me.tabTimePunch.Controls.Add(Me.GroupBoxClockInOut)
        Me.tabTimePunch.Location = New System.Drawing.Point(4, 22)
        Me.tabTimePunch.Name = "tabTimePunch"
        Me.tabTimePunch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTimePunch.Size = New System.Drawing.Size(534, 863)
        Me.tabTimePunch.TabIndex = 0
        Me.tabTimePunch.Text = "Clock In/Out"
        Me.tabTimePunch.UseVisualStyleBackColor = True
        '
        'tabUsers
        '
        Me.tabUsers.Controls.Add(Me.TableLayoutPanel1)
        Me.tabUsers.Location = New System.Drawing.Point(4, 22)
        Me.tabUsers.Name = "tabUsers"
        Me.tabUsers.Padding = New System.Windows.Forms.Padding(3)
        Me.tabUsers.Size = New System.Drawing.Size(534, 863)
        Me.tabUsers.TabIndex = 1
        Me.tabUsers.Text = "Users"
        Me.tabUsers.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ListViewUsers, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxUserListDescription, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBoxUserList, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonRefreshUsers, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(20, 6)
        Me.TableLayoutPanel1.MaximumSize = New System.Drawing.Size(494, 0)
        Me.TableLayoutPanel1.MinimumSize = New System.Drawing.Size(0, 70)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 334.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(494, 418)
        Me.TableLayoutPanel1.TabIndex = 28
        '
        'ListViewUsers
        '
        Me.ListViewUsers.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.ListViewUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName})
        Me.TableLayoutPanel1.SetColumnSpan(Me.ListViewUsers, 3)
        Me.ListViewUsers.ContextMenuStrip = Me.ContextMenuStripUsers
        Me.ListViewUsers.FullRowSelect = True
        Me.ListViewUsers.GridLines = True
        Me.ListViewUsers.HideSelection = False
        Me.ListViewUsers.Location = New System.Drawing.Point(3, 87)
        Me.ListViewUsers.MaximumSize = New System.Drawing.Size(460, 604)
        Me.ListViewUsers.MultiSelect = False
        Me.ListViewUsers.Name = "ListViewUsers"
        Me.ListViewUsers.Size = New System.Drawing.Size(460, 328)
        Me.ListViewUsers.TabIndex = 31
        Me.ListViewUsers.UseCompatibleStateImageBehavior = False
        Me.ListViewUsers.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 314
        '
        'ContextMenuStripUsers
        '
        Me.ContextMenuStripUsers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnrollFingerprintToolStripMenuItem, Me.DeleteFingerprintDataToolStripMenuItem})
        Me.ContextMenuStripUsers.Name = "ContextMenuStripUsers"
        Me.ContextMenuStripUsers.Size = New System.Drawing.Size(196, 48)
        '
        'EnrollFingerprintToolStripMenuItem
        '
        Me.EnrollFingerprintToolStripMenuItem.Name = "EnrollFingerprintToolStripMenuItem"
        Me.EnrollFingerprintToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.EnrollFingerprintToolStripMenuItem.Text = "Enroll/Edit Fingerprint"
        '
        'DeleteFingerprintDataToolStripMenuItem
        '
        Me.DeleteFingerprintDataToolStripMenuItem.Name = "DeleteFingerprintDataToolStripMenuItem"
        Me.DeleteFingerprintDataToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.DeleteFingerprintDataToolStripMenuItem.Text = "Delete Fingerprint Data"
        '
        'TextBoxUserListDescription
        '
        Me.TextBoxUserListDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxUserListDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxUserListDescription.Location = New System.Drawing.Point(77, 3)
        Me.TextBoxUserListDescription.MaximumSize = New System.Drawing.Size(0, 200)
        Me.TextBoxUserListDescription.Multiline = True
        Me.TextBoxUserListDescription.Name = "TextBoxUserListDescription"
        Me.TextBoxUserListDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxUserListDescription.Size = New System.Drawing.Size(339, 78)
        Me.TextBoxUserListDescription.TabIndex = 28
        '
        'PictureBoxUserList
        '
        Me.PictureBoxUserList.ErrorImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.businessmen
        Me.PictureBoxUserList.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.businessmen
        Me.PictureBoxUserList.InitialImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.businessmen
        Me.PictureBoxUserList.Location = New System.Drawing.Point(3, 3)
        Me.PictureBoxUserList.Name = "PictureBoxUserList"
        Me.PictureBoxUserList.Size = New System.Drawing.Size(64, 54)
        Me.PictureBoxUserList.TabIndex = 29
        Me.PictureBoxUserList.TabStop = False
        '
        'ButtonRefreshUsers
        '
        Me.ButtonRefreshUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRefreshUsers.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.refresh
        Me.ButtonRefreshUsers.Location = New System.Drawing.Point(422, 3)
        Me.ButtonRefreshUsers.Name = "ButtonRefreshUsers"
        Me.ButtonRefreshUsers.Size = New System.Drawing.Size(69, 57)
        Me.ButtonRefreshUsers.TabIndex = 30
        Me.ButtonRefreshUsers.UseVisualStyleBackColor = True
        '
        'tabHistory
        '
        Me.tabHistory.Controls.Add(Me.LabelHistoryHelp)
        Me.tabHistory.Controls.Add(Me.PictureBoxHistory)
        Me.tabHistory.Controls.Add(Me.ButtonRefreshHistory)
        Me.tabHistory.Controls.Add(Me.ListViewHistory)
        Me.tabHistory.Location = New System.Drawing.Point(4, 22)
        Me.tabHistory.Name = "tabHistory"
        Me.tabHistory.Size = New System.Drawing.Size(534, 863)
        Me.tabHistory.TabIndex = 2
        Me.tabHistory.Text = "Time Punch History"
        Me.tabHistory.UseVisualStyleBackColor = True
        '
        'LabelHistoryHelp
        '
        Me.LabelHistoryHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHistoryHelp.Location = New System.Drawing.Point(90, 16)
        Me.LabelHistoryHelp.Name = "LabelHistoryHelp"
        Me.LabelHistoryHelp.Size = New System.Drawing.Size(286, 71)
        Me.LabelHistoryHelp.TabIndex = 31
        Me.LabelHistoryHelp.Text = resources.GetString("LabelHistoryHelp.Text")
        '
        'PictureBoxHistory
        '
        Me.PictureBoxHistory.ErrorImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.calendar_up
        Me.PictureBoxHistory.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.calendar_up
        Me.PictureBoxHistory.InitialImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.calendar_up
        Me.PictureBoxHistory.Location = New System.Drawing.Point(20, 16)
        Me.PictureBoxHistory.Name = "PictureBoxHistory"
        Me.PictureBoxHistory.Size = New System.Drawing.Size(64, 54)
        Me.PictureBoxHistory.TabIndex = 30
        Me.PictureBoxHistory.TabStop = False
        '
        'ButtonRefreshHistory
        '
        Me.ButtonRefreshHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRefreshHistory.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.refresh
        Me.ButtonRefreshHistory.Location = New System.Drawing.Point(382, 16)
        Me.ButtonRefreshHistory.Name = "ButtonRefreshHistory"
        Me.ButtonRefreshHistory.Size = New System.Drawing.Size(95, 57)
        Me.ButtonRefreshHistory.TabIndex = 29
        Me.ButtonRefreshHistory.UseVisualStyleBackColor = True
        '
        'ListViewHistory
        '
        Me.ListViewHistory.AllowColumnReorder = True
        Me.ListViewHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewHistory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUser, Me.colStartShift, Me.colEndShift, Me.colJob})
        Me.ListViewHistory.FullRowSelect = True
        Me.ListViewHistory.GridLines = True
        Me.ListViewHistory.HideSelection = False
        Me.ListViewHistory.Location = New System.Drawing.Point(20, 99)
        Me.ListViewHistory.MaximumSize = New System.Drawing.Size(459, 596)
        Me.ListViewHistory.Name = "ListViewHistory"
        Me.ListViewHistory.Size = New System.Drawing.Size(459, 596)
        Me.ListViewHistory.TabIndex = 28
        Me.ListViewHistory.UseCompatibleStateImageBehavior = False
        Me.ListViewHistory.View = System.Windows.Forms.View.Details
        '
        'colUser
        '
        Me.colUser.Text = "Name"
        Me.colUser.Width = 130
        '
        'colStartShift
        '
        Me.colStartShift.Text = "Start Time"
        Me.colStartShift.Width = 116
        '
        'colEndShift
        '
        Me.colEndShift.Text = "End Time"
        Me.colEndShift.Width = 110
        '
        'colJob
        '
        Me.colJob.Text = "Job"
        Me.colJob.Width = 90
        '
        'tpDiagnostics
        '
        Me.tpDiagnostics.Controls.Add(Me.gbSignalR)
        Me.tpDiagnostics.Location = New System.Drawing.Point(4, 22)
        Me.tpDiagnostics.Name = "tpDiagnostics"
        Me.tpDiagnostics.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDiagnostics.Size = New System.Drawing.Size(534, 863)
        Me.tpDiagnostics.TabIndex = 3
        Me.tpDiagnostics.Text = "Status"
        Me.tpDiagnostics.UseVisualStyleBackColor = True
        '
        'gbSignalR
        '
        Me.gbSignalR.Controls.Add(Me.lblSignalRConnectionStatus)
        Me.gbSignalR.Controls.Add(Me.lblSignalRUrl)
        Me.gbSignalR.Controls.Add(Me.lblConnectionStatusHeading)
        Me.gbSignalR.Controls.Add(Me.lblSignalRUrlHeading)
        Me.gbSignalR.Enabled = False
        Me.gbSignalR.Location = New System.Drawing.Point(8, 16)
        Me.gbSignalR.Name = "gbSignalR"
        Me.gbSignalR.Size = New System.Drawing.Size(506, 71)
        Me.gbSignalR.TabIndex = 0
        Me.gbSignalR.TabStop = False
        Me.gbSignalR.Text = "SignalR"
        '
        'lblSignalRConnectionStatus
        '
        Me.lblSignalRConnectionStatus.AutoSize = True
        Me.lblSignalRConnectionStatus.Location = New System.Drawing.Point(114, 47)
        Me.lblSignalRConnectionStatus.Name = "lblSignalRConnectionStatus"
        Me.lblSignalRConnectionStatus.Size = New System.Drawing.Size(73, 13)
        Me.lblSignalRConnectionStatus.TabIndex = 3
        Me.lblSignalRConnectionStatus.Text = "Disconnected"
        '
        'lblSignalRUrl
        '
        Me.lblSignalRUrl.AutoSize = True
        Me.lblSignalRUrl.Location = New System.Drawing.Point(114, 20)
        Me.lblSignalRUrl.Name = "lblSignalRUrl"
        Me.lblSignalRUrl.Size = New System.Drawing.Size(107, 13)
        Me.lblSignalRUrl.TabIndex = 2
        Me.lblSignalRUrl.Text = "http://localhost:5000"
        '
        'lblConnectionStatusHeading
        '
        Me.lblConnectionStatusHeading.AutoSize = True
        Me.lblConnectionStatusHeading.Location = New System.Drawing.Point(7, 47)
        Me.lblConnectionStatusHeading.Name = "lblConnectionStatusHeading"
        Me.lblConnectionStatusHeading.Size = New System.Drawing.Size(97, 13)
        Me.lblConnectionStatusHeading.TabIndex = 1
        Me.lblConnectionStatusHeading.Text = "Connection Status:"
        '
        'lblSignalRUrlHeading
        '
        Me.lblSignalRUrlHeading.AutoSize = True
        Me.lblSignalRUrlHeading.Location = New System.Drawing.Point(7, 20)
        Me.lblSignalRUrlHeading.Name = "lblSignalRUrlHeading"
        Me.lblSignalRUrlHeading.Size = New System.Drawing.Size(66, 13)
        Me.lblSignalRUrlHeading.TabIndex = 0
        Me.lblSignalRUrlHeading.Text = "LiveLink Url:"
        '
        'TimerDisplayReset
        '
        Me.TimerDisplayReset.Enabled = True
        Me.TimerDisplayReset.Interval = 30000
        '
        'TimerSecond
        '
        Me.TimerSecond.Enabled = True
        Me.TimerSecond.Interval = 1000
        '
        'GroupBoxDateTime
        '
        Me.GroupBoxDateTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxDateTime.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxDateTime.Controls.Add(Me.pbSignalRState)
        Me.GroupBoxDateTime.Controls.Add(Me.LabelHeader)
        Me.GroupBoxDateTime.Controls.Add(Me.TextBoxTime)
        Me.GroupBoxDateTime.Location = New System.Drawing.Point(4, 0)
        Me.GroupBoxDateTime.Name = "GroupBoxDateTime"
        Me.GroupBoxDateTime.Size = New System.Drawing.Size(532, 49)
        Me.GroupBoxDateTime.TabIndex = 7
        Me.GroupBoxDateTime.TabStop = False
        '
        'pbSignalRState
        '
        Me.pbSignalRState.ErrorImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.Disconnected_16x16
        Me.pbSignalRState.Image = Global.Brinofen.POS.EasyClock.My.Resources.Resources.Disconnected_16x16
        Me.pbSignalRState.InitialImage = Global.Brinofen.POS.EasyClock.My.Resources.Resources.Disconnected_16x16
        Me.pbSignalRState.Location = New System.Drawing.Point(494, 19)
        Me.pbSignalRState.Name = "pbSignalRState"
        Me.pbSignalRState.Size = New System.Drawing.Size(16, 16)
        Me.pbSignalRState.TabIndex = 9
        Me.pbSignalRState.TabStop = False
        Me.pbSignalRState.Visible = False
        '
        'LabelHeader
        '
        Me.LabelHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeader.Location = New System.Drawing.Point(7, 16)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(283, 30)
        Me.LabelHeader.TabIndex = 8
        Me.LabelHeader.Text = "ObleTia Easy Clock"
        '
        'TextBoxTime
        '
        Me.TextBoxTime.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBoxTime.Enabled = False
        Me.TextBoxTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTime.Location = New System.Drawing.Point(341, 16)
        Me.TextBoxTime.Name = "TextBoxTime"
        Me.TextBoxTime.ReadOnly = True
        Me.TextBoxTime.Size = New System.Drawing.Size(147, 22)
        Me.TextBoxTime.TabIndex = 7
        Me.TextBoxTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TimerEmployeeRefresh
        '
        Me.TimerEmployeeRefresh.Interval = 60000
        '
        'TimerCheckSignalRConnection
        '
        Me.TimerCheckSignalRConnection.Interval = 1000
        '
        'UserClock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(530, 873)
        Me.Controls.Add(Me.GroupBoxDateTime)
        Me.Controls.Add(Me.tabControlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "UserClock"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Easy Clock"
        Me.PanelUserPass.ResumeLayout(False)
        Me.PanelUserLogin.ResumeLayout(False)
        Me.PanelUserLogin.PerformLayout()
        CType(Me.PictureBoxUserImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEmployeeID.ResumeLayout(False)
        Me.PanelEmployeeID.PerformLayout()
        Me.PanelJobCode.ResumeLayout(False)
        Me.PanelJobCode.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxClockInOut.ResumeLayout(False)
        Me.PanelJobRole.ResumeLayout(False)
        Me.PanelJobRole.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelStartEndButtons.ResumeLayout(False)
        Me.PanelRestPause.ResumeLayout(False)
        Me.PanelBreaks.ResumeLayout(False)
        Me.PanelMessages.ResumeLayout(False)
        Me.tabControlMain.ResumeLayout(False)
        Me.tabTimePunch.ResumeLayout(False)
        Me.tabUsers.ResumeLayout(False)
        Me.tabUsers.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ContextMenuStripUsers.ResumeLayout(False)
        CType(Me.PictureBoxUserList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabHistory.ResumeLayout(False)
        CType(Me.PictureBoxHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDiagnostics.ResumeLayout(False)
        Me.gbSignalR.ResumeLayout(False)
        Me.gbSignalR.PerformLayout()
        Me.GroupBoxDateTime.ResumeLayout(False)
        Me.GroupBoxDateTime.PerformLayout()
        CType(Me.pbSignalRState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
