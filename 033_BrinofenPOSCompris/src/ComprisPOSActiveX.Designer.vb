Partial Class ComprisPOSActiveX
    Inherits System.Windows.Forms.Form

#Region " Form Designer Generated Code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBoxCode As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAccessCode As System.Windows.Forms.Button
    Friend WithEvents LabelCommand As System.Windows.Forms.Label
    Friend WithEvents ButtonStatus As System.Windows.Forms.Button
    Friend WithEvents LabelDate As System.Windows.Forms.Label
    Friend WithEvents ButtonSOD As System.Windows.Forms.Button
    Friend WithEvents ButtonEOD As System.Windows.Forms.Button
    Friend WithEvents ListViewTerminals As System.Windows.Forms.ListView
    Friend WithEvents colTerminalNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents TimerDate As System.Windows.Forms.Timer
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents LabelObleTia As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ComprisPOSActiveX))
        Me.ButtonStatus = New System.Windows.Forms.Button
        Me.LabelCommand = New System.Windows.Forms.Label
        Me.ButtonSOD = New System.Windows.Forms.Button
        Me.ButtonEOD = New System.Windows.Forms.Button
        Me.LabelDate = New System.Windows.Forms.Label
        Me.LabelObleTia = New System.Windows.Forms.Label
        Me.ListViewTerminals = New System.Windows.Forms.ListView
        Me.colTerminalNo = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.TimerDate = New System.Windows.Forms.Timer(Me.components)
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.LabelCopyright = New System.Windows.Forms.Label
        Me.TextBoxCode = New System.Windows.Forms.TextBox
        Me.ButtonAccessCode = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ButtonStatus
        '
        Me.ButtonStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ButtonStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStatus.ForeColor = System.Drawing.Color.Black
        Me.ButtonStatus.Location = New System.Drawing.Point(192, 80)
        Me.ButtonStatus.Name = "ButtonStatus"
        Me.ButtonStatus.Size = New System.Drawing.Size(64, 48)
        Me.ButtonStatus.TabIndex = 3
        Me.ButtonStatus.Text = "STATUS"
        Me.ButtonStatus.UseVisualStyleBackColor = False
        '
        'LabelCommand
        '
        Me.LabelCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCommand.Location = New System.Drawing.Point(432, 32)
        Me.LabelCommand.Name = "LabelCommand"
        Me.LabelCommand.Size = New System.Drawing.Size(72, 23)
        Me.LabelCommand.TabIndex = 75
        '
        'ButtonSOD
        '
        Me.ButtonSOD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSOD.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ButtonSOD.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSOD.ForeColor = System.Drawing.Color.Black
        Me.ButtonSOD.Location = New System.Drawing.Point(192, 136)
        Me.ButtonSOD.Name = "ButtonSOD"
        Me.ButtonSOD.Size = New System.Drawing.Size(64, 48)
        Me.ButtonSOD.TabIndex = 76
        Me.ButtonSOD.Text = "START OF DAY"
        Me.ButtonSOD.UseVisualStyleBackColor = False
        '
        'ButtonEOD
        '
        Me.ButtonEOD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEOD.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ButtonEOD.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonEOD.ForeColor = System.Drawing.Color.Black
        Me.ButtonEOD.Location = New System.Drawing.Point(192, 192)
        Me.ButtonEOD.Name = "ButtonEOD"
        Me.ButtonEOD.Size = New System.Drawing.Size(64, 48)
        Me.ButtonEOD.TabIndex = 77
        Me.ButtonEOD.Text = "END OF DAY"
        Me.ButtonEOD.UseVisualStyleBackColor = False
        '
        'LabelDate
        '
        Me.LabelDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelDate.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.LabelDate.ForeColor = System.Drawing.Color.Black
        Me.LabelDate.Location = New System.Drawing.Point(16, 296)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.Size = New System.Drawing.Size(152, 16)
        Me.LabelDate.TabIndex = 78
        '
        'LabelObleTia
        '
        Me.LabelObleTia.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelObleTia.Image = CType(resources.GetObject("LabelObleTia.Image"), System.Drawing.Image)
        Me.LabelObleTia.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.LabelObleTia.Location = New System.Drawing.Point(0, 0)
        Me.LabelObleTia.Name = "LabelObleTia"
        Me.LabelObleTia.Size = New System.Drawing.Size(280, 56)
        Me.LabelObleTia.TabIndex = 80
        '
        'ListViewTerminals
        '
        Me.ListViewTerminals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewTerminals.CheckBoxes = True
        Me.ListViewTerminals.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTerminalNo, Me.colStatus})
        Me.ListViewTerminals.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.ListViewTerminals.ForeColor = System.Drawing.Color.Black
        Me.ListViewTerminals.FullRowSelect = True
        Me.ListViewTerminals.GridLines = True
        Me.ListViewTerminals.Location = New System.Drawing.Point(16, 80)
        Me.ListViewTerminals.Name = "ListViewTerminals"
        Me.ListViewTerminals.Size = New System.Drawing.Size(152, 213)
        Me.ListViewTerminals.TabIndex = 81
        Me.ListViewTerminals.UseCompatibleStateImageBehavior = False
        Me.ListViewTerminals.View = System.Windows.Forms.View.Details
        '
        'colTerminalNo
        '
        Me.colTerminalNo.Text = "Terminal #"
        Me.colTerminalNo.Width = 75
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 57
        '
        'TimerDate
        '
        Me.TimerDate.Enabled = True
        '
        'LabelStatus
        '
        Me.LabelStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStatus.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.LabelStatus.ForeColor = System.Drawing.Color.Black
        Me.LabelStatus.Location = New System.Drawing.Point(192, 288)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(64, 24)
        Me.LabelStatus.TabIndex = 82
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCopyright.BackColor = System.Drawing.Color.Transparent
        Me.LabelCopyright.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCopyright.ForeColor = System.Drawing.Color.Gray
        Me.LabelCopyright.Location = New System.Drawing.Point(0, 318)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(280, 16)
        Me.LabelCopyright.TabIndex = 83
        Me.LabelCopyright.Text = "ObleTia"
        Me.LabelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxCode
        '
        Me.TextBoxCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCode.Location = New System.Drawing.Point(192, 246)
        Me.TextBoxCode.Name = "TextBoxCode"
        Me.TextBoxCode.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxCode.Size = New System.Drawing.Size(64, 21)
        Me.TextBoxCode.TabIndex = 84
        '
        'ButtonAccessCode
        '
        Me.ButtonAccessCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAccessCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ButtonAccessCode.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAccessCode.ForeColor = System.Drawing.Color.Black
        Me.ButtonAccessCode.Location = New System.Drawing.Point(192, 272)
        Me.ButtonAccessCode.Name = "ButtonAccessCode"
        Me.ButtonAccessCode.Size = New System.Drawing.Size(64, 21)
        Me.ButtonAccessCode.TabIndex = 85
        Me.ButtonAccessCode.Text = "CODE"
        Me.ButtonAccessCode.UseVisualStyleBackColor = False
        '
        'ComprisPOSActiveX
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(280, 334)
        Me.Controls.Add(Me.ButtonAccessCode)
        Me.Controls.Add(Me.TextBoxCode)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.ListViewTerminals)
        Me.Controls.Add(Me.LabelObleTia)
        Me.Controls.Add(Me.LabelDate)
        Me.Controls.Add(Me.ButtonEOD)
        Me.Controls.Add(Me.ButtonSOD)
        Me.Controls.Add(Me.LabelCommand)
        Me.Controls.Add(Me.ButtonStatus)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(288, 368)
        Me.Name = "ComprisPOSActiveX"
        Me.Text = "ObleTia - Compris"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
