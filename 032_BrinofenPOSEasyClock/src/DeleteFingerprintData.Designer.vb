<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeleteFingerprintData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeleteFingerprintData))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnAccessCode = New System.Windows.Forms.Button()
        Me.TextBoxAccessCode = New System.Windows.Forms.TextBox()
        Me.lblConfirmText = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 10)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'btnAccessCode
        '
        Me.btnAccessCode.Location = New System.Drawing.Point(177, 20)
        Me.btnAccessCode.Name = "btnAccessCode"
        Me.btnAccessCode.Size = New System.Drawing.Size(92, 23)
        Me.btnAccessCode.TabIndex = 14
        Me.btnAccessCode.Text = "Access Code"
        Me.btnAccessCode.UseVisualStyleBackColor = True
        '
        'TextBoxAccessCode
        '
        Me.TextBoxAccessCode.Location = New System.Drawing.Point(79, 22)
        Me.TextBoxAccessCode.Name = "TextBoxAccessCode"
        Me.TextBoxAccessCode.Size = New System.Drawing.Size(92, 20)
        Me.TextBoxAccessCode.TabIndex = 13
        '
        'lblConfirmText
        '
        Me.lblConfirmText.AutoSize = True
        Me.lblConfirmText.Location = New System.Drawing.Point(76, 30)
        Me.lblConfirmText.Name = "lblConfirmText"
        Me.lblConfirmText.Size = New System.Drawing.Size(317, 13)
        Me.lblConfirmText.TabIndex = 16
        Me.lblConfirmText.Text = "Are you sure you want to delete fingerprint data for this employee?"
        Me.lblConfirmText.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(127, 83)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 17
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(225, 83)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'DeleteFingerprintData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 60)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblConfirmText)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnAccessCode)
        Me.Controls.Add(Me.TextBoxAccessCode)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DeleteFingerprintData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Delete Employee Fingerprint Data"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnAccessCode As System.Windows.Forms.Button
    Friend WithEvents TextBoxAccessCode As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirmText As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
