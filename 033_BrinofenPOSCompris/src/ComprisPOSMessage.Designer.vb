<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComprisPOSMessage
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Error Terminals")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ComprisPOSMessage))
        Me.treeViewTerminals = New System.Windows.Forms.TreeView()
        Me.rtbPOSMessage = New System.Windows.Forms.RichTextBox()
        Me.LinkDocument = New System.Windows.Forms.LinkLabel()
        Me.btOK = New System.Windows.Forms.Button()
        Me.LabelError = New System.Windows.Forms.Label()
        Me.TimerError = New System.Windows.Forms.Timer(Me.components)
        Me.tlpanelMessage = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpanelMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'treeViewTerminals
        '
        Me.treeViewTerminals.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.treeViewTerminals.Location = New System.Drawing.Point(746, 19)
        Me.treeViewTerminals.Name = "treeViewTerminals"
        TreeNode1.Name = "terminals"
        TreeNode1.Text = "Error Terminals"
        Me.treeViewTerminals.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.treeViewTerminals.Size = New System.Drawing.Size(242, 211)
        Me.treeViewTerminals.TabIndex = 0
        '
        'rtbPOSMessage
        '
        Me.rtbPOSMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbPOSMessage.Location = New System.Drawing.Point(19, 19)
        Me.rtbPOSMessage.Name = "rtbPOSMessage"
        Me.rtbPOSMessage.Size = New System.Drawing.Size(705, 211)
        Me.rtbPOSMessage.TabIndex = 1
        Me.rtbPOSMessage.Text = ""
        '
        'LinkDocument
        '
        Me.LinkDocument.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LinkDocument.AutoSize = True
        Me.LinkDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkDocument.Location = New System.Drawing.Point(274, 233)
        Me.LinkDocument.Name = "LinkDocument"
        Me.LinkDocument.Size = New System.Drawing.Size(195, 31)
        Me.LinkDocument.TabIndex = 2
        Me.LinkDocument.TabStop = True
        Me.LinkDocument.Text = "Document Link"
        Me.LinkDocument.Visible = False
        '
        'btOK
        '
        Me.btOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btOK.Location = New System.Drawing.Point(300, 296)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(142, 45)
        Me.btOK.TabIndex = 3
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = False
        '
        'LabelError
        '
        Me.LabelError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelError.AutoSize = True
        Me.LabelError.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelError.ForeColor = System.Drawing.Color.Red
        Me.LabelError.Location = New System.Drawing.Point(785, 289)
        Me.LabelError.Name = "LabelError"
        Me.LabelError.Size = New System.Drawing.Size(203, 55)
        Me.LabelError.TabIndex = 4
        Me.LabelError.Text = "ERROR"
        '
        'TimerError
        '
        Me.TimerError.Enabled = True
        Me.TimerError.Interval = 700
        '
        'tlpanelMessage
        '
        Me.tlpanelMessage.AutoSize = True
        Me.tlpanelMessage.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpanelMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.tlpanelMessage.ColumnCount = 5
        Me.tlpanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 248.0!))
        Me.tlpanelMessage.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpanelMessage.Controls.Add(Me.rtbPOSMessage, 1, 1)
        Me.tlpanelMessage.Controls.Add(Me.LinkDocument, 1, 2)
        Me.tlpanelMessage.Controls.Add(Me.LabelError, 3, 3)
        Me.tlpanelMessage.Controls.Add(Me.treeViewTerminals, 3, 1)
        Me.tlpanelMessage.Controls.Add(Me.btOK, 1, 3)
        Me.tlpanelMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpanelMessage.Location = New System.Drawing.Point(0, 0)
        Me.tlpanelMessage.Name = "tlpanelMessage"
        Me.tlpanelMessage.RowCount = 5
        Me.tlpanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpanelMessage.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpanelMessage.Size = New System.Drawing.Size(1007, 367)
        Me.tlpanelMessage.TabIndex = 5
        '
        'ComprisPOSMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1007, 367)
        Me.Controls.Add(Me.tlpanelMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ComprisPOSMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ObleTia - Compris Error"
        Me.TopMost = True
        Me.tlpanelMessage.ResumeLayout(False)
        Me.tlpanelMessage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents treeViewTerminals As System.Windows.Forms.TreeView
    Friend WithEvents rtbPOSMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents LinkDocument As System.Windows.Forms.LinkLabel
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents LabelError As System.Windows.Forms.Label
    Friend WithEvents TimerError As System.Windows.Forms.Timer
    Friend WithEvents tlpanelMessage As TableLayoutPanel
End Class
