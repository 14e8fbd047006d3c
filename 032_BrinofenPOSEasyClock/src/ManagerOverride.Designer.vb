<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManagerOverride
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManagerOverride))
        Me.LabelUserName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonSubmit = New System.Windows.Forms.Button()
        Me.TextBoxUserName = New System.Windows.Forms.TextBox()
        Me.TextBoxManagerPassword = New System.Windows.Forms.TextBox()
        Me.ComboBoxManagerName = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelObleTia = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelUserRequest = New System.Windows.Forms.Label()
        Me.LabelUserShiftType = New System.Windows.Forms.Label()
        Me.TextBoxCurrentTime = New System.Windows.Forms.TextBox()
        Me.LabelDate = New System.Windows.Forms.Label()
        Me.TimerMain = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LabelUserName
        '
        Me.LabelUserName.AutoSize = True
        Me.LabelUserName.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelUserName.ForeColor = System.Drawing.Color.Black
        Me.LabelUserName.Location = New System.Drawing.Point(12, 83)
        Me.LabelUserName.Name = "LabelUserName"
        Me.LabelUserName.Size = New System.Drawing.Size(92, 16)
        Me.LabelUserName.TabIndex = 0
        Me.LabelUserName.Text = "User Name:"
        Me.LabelUserName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(28, 252)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Manager:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(341, 288)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(119, 31)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonSubmit
        '
        Me.ButtonSubmit.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSubmit.Location = New System.Drawing.Point(341, 252)
        Me.ButtonSubmit.Name = "ButtonSubmit"
        Me.ButtonSubmit.Size = New System.Drawing.Size(119, 30)
        Me.ButtonSubmit.TabIndex = 3
        Me.ButtonSubmit.Text = "Submit"
        Me.ButtonSubmit.UseVisualStyleBackColor = True
        '
        'TextBoxUserName
        '
        Me.TextBoxUserName.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.TextBoxUserName.Location = New System.Drawing.Point(112, 83)
        Me.TextBoxUserName.Name = "TextBoxUserName"
        Me.TextBoxUserName.ReadOnly = True
        Me.TextBoxUserName.Size = New System.Drawing.Size(225, 30)
        Me.TextBoxUserName.TabIndex = 5
        '
        'TextBoxManagerPassword
        '
        Me.TextBoxManagerPassword.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.TextBoxManagerPassword.Location = New System.Drawing.Point(112, 288)
        Me.TextBoxManagerPassword.Name = "TextBoxManagerPassword"
        Me.TextBoxManagerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxManagerPassword.Size = New System.Drawing.Size(225, 30)
        Me.TextBoxManagerPassword.TabIndex = 6
        '
        'ComboBoxManagerName
        '
        Me.ComboBoxManagerName.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.ComboBoxManagerName.FormattingEnabled = True
        Me.ComboBoxManagerName.Location = New System.Drawing.Point(112, 252)
        Me.ComboBoxManagerName.Name = "ComboBoxManagerName"
        Me.ComboBoxManagerName.Size = New System.Drawing.Size(225, 31)
        Me.ComboBoxManagerName.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(21, 288)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Password:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelObleTia
        '
        Me.LabelObleTia.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.LabelObleTia.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelObleTia.ForeColor = System.Drawing.Color.Transparent
        Me.LabelObleTia.Image = CType(resources.GetObject("LabelObleTia.Image"), System.Drawing.Image)
        Me.LabelObleTia.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.LabelObleTia.Location = New System.Drawing.Point(0, 0)
        Me.LabelObleTia.Name = "LabelObleTia"
        Me.LabelObleTia.Size = New System.Drawing.Size(525, 64)
        Me.LabelObleTia.TabIndex = 32
        '
        'LabelCopyright
        '
        Me.LabelCopyright.BackColor = System.Drawing.Color.Transparent
        Me.LabelCopyright.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelCopyright.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCopyright.ForeColor = System.Drawing.Color.Gray
        Me.LabelCopyright.Location = New System.Drawing.Point(0, 336)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(525, 16)
        Me.LabelCopyright.TabIndex = 33
        Me.LabelCopyright.Text = "ObleTia"
        Me.LabelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelUserRequest
        '
        Me.LabelUserRequest.BackColor = System.Drawing.Color.Transparent
        Me.LabelUserRequest.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelUserRequest.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUserRequest.ForeColor = System.Drawing.Color.Black
        Me.LabelUserRequest.Location = New System.Drawing.Point(112, 136)
        Me.LabelUserRequest.Name = "LabelUserRequest"
        Me.LabelUserRequest.Size = New System.Drawing.Size(348, 96)
        Me.LabelUserRequest.TabIndex = 22
        '
        'LabelUserShiftType
        '
        Me.LabelUserShiftType.AutoSize = True
        Me.LabelUserShiftType.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelUserShiftType.ForeColor = System.Drawing.Color.Black
        Me.LabelUserShiftType.Location = New System.Drawing.Point(32, 135)
        Me.LabelUserShiftType.Name = "LabelUserShiftType"
        Me.LabelUserShiftType.Size = New System.Drawing.Size(72, 16)
        Me.LabelUserShiftType.TabIndex = 6
        Me.LabelUserShiftType.Text = "Request:"
        Me.LabelUserShiftType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxCurrentTime
        '
        Me.TextBoxCurrentTime.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TextBoxCurrentTime.Font = New System.Drawing.Font("Verdana", 14.0!)
        Me.TextBoxCurrentTime.ForeColor = System.Drawing.Color.Black
        Me.TextBoxCurrentTime.Location = New System.Drawing.Point(341, 83)
        Me.TextBoxCurrentTime.Name = "TextBoxCurrentTime"
        Me.TextBoxCurrentTime.ReadOnly = True
        Me.TextBoxCurrentTime.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TextBoxCurrentTime.Size = New System.Drawing.Size(119, 30)
        Me.TextBoxCurrentTime.TabIndex = 34
        Me.TextBoxCurrentTime.Text = "2:30PM"
        Me.TextBoxCurrentTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelDate
        '
        Me.LabelDate.BackColor = System.Drawing.Color.Transparent
        Me.LabelDate.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDate.ForeColor = System.Drawing.Color.Black
        Me.LabelDate.Location = New System.Drawing.Point(284, 116)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.Size = New System.Drawing.Size(176, 16)
        Me.LabelDate.TabIndex = 35
        Me.LabelDate.Text = "Date"
        Me.LabelDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerMain
        '
        Me.TimerMain.Enabled = True
        Me.TimerMain.Interval = 5000
        '
        'ManagerOverride
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(525, 352)
        Me.Controls.Add(Me.LabelDate)
        Me.Controls.Add(Me.TextBoxCurrentTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxManagerPassword)
        Me.Controls.Add(Me.LabelUserRequest)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBoxManagerName)
        Me.Controls.Add(Me.LabelUserShiftType)
        Me.Controls.Add(Me.LabelUserName)
        Me.Controls.Add(Me.TextBoxUserName)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.LabelObleTia)
        Me.Controls.Add(Me.ButtonSubmit)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ManagerOverride"
        Me.Text = "Manager Override"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelUserName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonSubmit As System.Windows.Forms.Button
    Friend WithEvents TextBoxUserName As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxManagerPassword As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxManagerName As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelObleTia As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents LabelUserShiftType As System.Windows.Forms.Label
    Friend WithEvents LabelUserRequest As System.Windows.Forms.Label
    Friend WithEvents TextBoxCurrentTime As System.Windows.Forms.TextBox
    Friend WithEvents LabelDate As System.Windows.Forms.Label
    Friend WithEvents TimerMain As System.Windows.Forms.Timer
End Class
