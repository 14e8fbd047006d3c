<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class zkUserEditForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(zkUserEditForm))
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.LabelUserInfo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.textPassword = New System.Windows.Forms.MaskedTextBox()
        Me.ComboBoxSecurity = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.checkEnabled = New System.Windows.Forms.CheckBox()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.textEmployeeNumber = New System.Windows.Forms.MaskedTextBox()
        Me.textName = New System.Windows.Forms.MaskedTextBox()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox4
        '
        Me.PictureBox4.ErrorImage = Global.Brinofen.POS.ZKSoftware.My.Resources.Resources.businessmen
        Me.PictureBox4.Image = Global.Brinofen.POS.ZKSoftware.My.Resources.Resources.businessmen
        Me.PictureBox4.InitialImage = Global.Brinofen.POS.ZKSoftware.My.Resources.Resources.businessmen
        Me.PictureBox4.Location = New System.Drawing.Point(2, 3)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox4.TabIndex = 27
        Me.PictureBox4.TabStop = False
        '
        'LabelUserInfo
        '
        Me.LabelUserInfo.Location = New System.Drawing.Point(59, 13)
        Me.LabelUserInfo.Name = "LabelUserInfo"
        Me.LabelUserInfo.Size = New System.Drawing.Size(251, 49)
        Me.LabelUserInfo.TabIndex = 28
        Me.LabelUserInfo.Text = $"Add or edit any of the users information. To update the device, select ""Upload Ch" &
    $"anges"" from the main user form"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(59, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(59, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Employee #"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(59, 119)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Password"
        '
        'textPassword
        '
        Me.textPassword.Location = New System.Drawing.Point(126, 119)
        Me.textPassword.Mask = "9999"
        Me.textPassword.Name = "textPassword"
        Me.textPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textPassword.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.textPassword.Size = New System.Drawing.Size(75, 20)
        Me.textPassword.TabIndex = 3
        '
        'ComboBoxSecurity
        '
        Me.ComboBoxSecurity.FormattingEnabled = True
        Me.ComboBoxSecurity.Location = New System.Drawing.Point(126, 146)
        Me.ComboBoxSecurity.Name = "ComboBoxSecurity"
        Me.ComboBoxSecurity.Size = New System.Drawing.Size(154, 21)
        Me.ComboBoxSecurity.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(59, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Security"
        '
        'checkEnabled
        '
        Me.checkEnabled.AutoSize = True
        Me.checkEnabled.Checked = True
        Me.checkEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkEnabled.Location = New System.Drawing.Point(215, 122)
        Me.checkEnabled.Name = "checkEnabled"
        Me.checkEnabled.Size = New System.Drawing.Size(65, 17)
        Me.checkEnabled.TabIndex = 4
        Me.checkEnabled.Text = "Enabled"
        Me.checkEnabled.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(126, 181)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSave.TabIndex = 6
        Me.ButtonSave.Text = "&Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(205, 181)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 7
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'textEmployeeNumber
        '
        Me.textEmployeeNumber.Location = New System.Drawing.Point(126, 91)
        Me.textEmployeeNumber.Mask = "999999"
        Me.textEmployeeNumber.Name = "textEmployeeNumber"
        Me.textEmployeeNumber.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.textEmployeeNumber.ReadOnly = True
        Me.textEmployeeNumber.Size = New System.Drawing.Size(75, 20)
        Me.textEmployeeNumber.TabIndex = 2
        '
        'textName
        '
        Me.textName.Location = New System.Drawing.Point(126, 65)
        Me.textName.Mask = "AAAAAAAA"
        Me.textName.Name = "textName"
        Me.textName.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.textName.Size = New System.Drawing.Size(75, 20)
        Me.textName.TabIndex = 1
        '
        'zkUserEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 238)
        Me.Controls.Add(Me.textName)
        Me.Controls.Add(Me.textEmployeeNumber)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.checkEnabled)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ComboBoxSecurity)
        Me.Controls.Add(Me.textPassword)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelUserInfo)
        Me.Controls.Add(Me.PictureBox4)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "zkUserEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit User"
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelUserInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents textPassword As System.Windows.Forms.MaskedTextBox
    Friend WithEvents ComboBoxSecurity As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents checkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents textEmployeeNumber As System.Windows.Forms.MaskedTextBox
    Friend WithEvents textName As System.Windows.Forms.MaskedTextBox
End Class
