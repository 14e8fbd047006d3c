<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomDialog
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
        Me.btnSeekManagerApproval = New System.Windows.Forms.Button()
        Me.btnClockInAsPerSchedule = New System.Windows.Forms.Button()
        Me.lblDialogText = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSeekManagerApproval
        '
        Me.btnSeekManagerApproval.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSeekManagerApproval.Location = New System.Drawing.Point(32, 101)
        Me.btnSeekManagerApproval.Name = "btnSeekManagerApproval"
        Me.btnSeekManagerApproval.Size = New System.Drawing.Size(137, 45)
        Me.btnSeekManagerApproval.TabIndex = 25
        Me.btnSeekManagerApproval.Text = "1 - Seek Manager's Approval"
        Me.btnSeekManagerApproval.UseVisualStyleBackColor = True
        '
        'btnClockInAsPerSchedule
        '
        Me.btnClockInAsPerSchedule.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClockInAsPerSchedule.Location = New System.Drawing.Point(175, 101)
        Me.btnClockInAsPerSchedule.Name = "btnClockInAsPerSchedule"
        Me.btnClockInAsPerSchedule.Size = New System.Drawing.Size(137, 45)
        Me.btnClockInAsPerSchedule.TabIndex = 26
        Me.btnClockInAsPerSchedule.Text = "2 - Clock in as per Schedule"
        Me.btnClockInAsPerSchedule.UseVisualStyleBackColor = True
        '
        'lblDialogText
        '
        Me.lblDialogText.AutoSize = True
        Me.lblDialogText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblDialogText.Location = New System.Drawing.Point(29, 20)
        Me.lblDialogText.MaximumSize = New System.Drawing.Size(300, 0)
        Me.lblDialogText.Name = "lblDialogText"
        Me.lblDialogText.Size = New System.Drawing.Size(283, 64)
        Me.lblDialogText.TabIndex = 27
        Me.lblDialogText.Text = "You are attempting to Start a Shift before your rostered start time. Press 1 to s" & _
    "eek Managers approval. Press 2 to be clocked in as per your scheduled start time." & _
    ""
        '
        'CustomDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 158)
        Me.Controls.Add(Me.lblDialogText)
        Me.Controls.Add(Me.btnClockInAsPerSchedule)
        Me.Controls.Add(Me.btnSeekManagerApproval)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Validation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSeekManagerApproval As System.Windows.Forms.Button
    Friend WithEvents btnClockInAsPerSchedule As System.Windows.Forms.Button
    Friend WithEvents lblDialogText As Label
End Class
