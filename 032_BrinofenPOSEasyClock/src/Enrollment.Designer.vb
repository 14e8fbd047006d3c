<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Enrollment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Enrollment))
        Me.lblPlaceFinger = New System.Windows.Forms.Label()
        Me.pbFingerPrint1 = New System.Windows.Forms.PictureBox()
        Me.TextBoxAccessCode = New System.Windows.Forms.TextBox()
        Me.btnAccessCode = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pbFingerPrint2 = New System.Windows.Forms.PictureBox()
        Me.pbFingerPrint3 = New System.Windows.Forms.PictureBox()
        Me.pbFingerPrint4 = New System.Windows.Forms.PictureBox()
        Me.btnSave = New System.Windows.Forms.Button()
        CType(Me.pbFingerPrint1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFingerPrint2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFingerPrint3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFingerPrint4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPlaceFinger
        '
        Me.lblPlaceFinger.Location = New System.Drawing.Point(72, 22)
        Me.lblPlaceFinger.Name = "lblPlaceFinger"
        Me.lblPlaceFinger.Size = New System.Drawing.Size(351, 19)
        Me.lblPlaceFinger.TabIndex = 6
        Me.lblPlaceFinger.Text = "Place any finger on the reader to capture fingerprint..."
        Me.lblPlaceFinger.Visible = False
        '
        'pbFingerPrint1
        '
        Me.pbFingerPrint1.BackColor = System.Drawing.Color.White
        Me.pbFingerPrint1.Location = New System.Drawing.Point(4, 62)
        Me.pbFingerPrint1.Name = "pbFingerPrint1"
        Me.pbFingerPrint1.Size = New System.Drawing.Size(244, 273)
        Me.pbFingerPrint1.TabIndex = 8
        Me.pbFingerPrint1.TabStop = False
        '
        'TextBoxAccessCode
        '
        Me.TextBoxAccessCode.Location = New System.Drawing.Point(75, 19)
        Me.TextBoxAccessCode.Name = "TextBoxAccessCode"
        Me.TextBoxAccessCode.Size = New System.Drawing.Size(92, 20)
        Me.TextBoxAccessCode.TabIndex = 9
        '
        'btnAccessCode
        '
        Me.btnAccessCode.Location = New System.Drawing.Point(173, 17)
        Me.btnAccessCode.Name = "btnAccessCode"
        Me.btnAccessCode.Size = New System.Drawing.Size(92, 23)
        Me.btnAccessCode.TabIndex = 10
        Me.btnAccessCode.Text = "Access Code"
        Me.btnAccessCode.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'pbFingerPrint2
        '
        Me.pbFingerPrint2.BackColor = System.Drawing.Color.White
        Me.pbFingerPrint2.Location = New System.Drawing.Point(254, 62)
        Me.pbFingerPrint2.Name = "pbFingerPrint2"
        Me.pbFingerPrint2.Size = New System.Drawing.Size(244, 273)
        Me.pbFingerPrint2.TabIndex = 12
        Me.pbFingerPrint2.TabStop = False
        '
        'pbFingerPrint3
        '
        Me.pbFingerPrint3.BackColor = System.Drawing.Color.White
        Me.pbFingerPrint3.Location = New System.Drawing.Point(504, 62)
        Me.pbFingerPrint3.Name = "pbFingerPrint3"
        Me.pbFingerPrint3.Size = New System.Drawing.Size(244, 273)
        Me.pbFingerPrint3.TabIndex = 13
        Me.pbFingerPrint3.TabStop = False
        '
        'pbFingerPrint4
        '
        Me.pbFingerPrint4.BackColor = System.Drawing.Color.White
        Me.pbFingerPrint4.Location = New System.Drawing.Point(754, 62)
        Me.pbFingerPrint4.Name = "pbFingerPrint4"
        Me.pbFingerPrint4.Size = New System.Drawing.Size(244, 273)
        Me.pbFingerPrint4.TabIndex = 14
        Me.pbFingerPrint4.TabStop = False
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(452, 356)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(98, 23)
        Me.btnSave.TabIndex = 15
        Me.btnSave.Text = "OK"
        Me.btnSave.UseVisualStyleBackColor = True
        Me.btnSave.Visible = False
        '
        'Enrollment
        '
        Me.AcceptButton = Me.btnAccessCode
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(363, 60)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.pbFingerPrint4)
        Me.Controls.Add(Me.pbFingerPrint3)
        Me.Controls.Add(Me.pbFingerPrint2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnAccessCode)
        Me.Controls.Add(Me.TextBoxAccessCode)
        Me.Controls.Add(Me.pbFingerPrint1)
        Me.Controls.Add(Me.lblPlaceFinger)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Enrollment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Fingerprint Enrollment"
        CType(Me.pbFingerPrint1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFingerPrint2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFingerPrint3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFingerPrint4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents lblPlaceFinger As System.Windows.Forms.Label
    Friend WithEvents pbFingerPrint1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxAccessCode As System.Windows.Forms.TextBox
    Friend WithEvents btnAccessCode As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbFingerPrint2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbFingerPrint3 As System.Windows.Forms.PictureBox
    Friend WithEvents pbFingerPrint4 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
