Partial Public Class NewEntry

    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(NewEntry))
        Me.LabelSite = New System.Windows.Forms.Label
        Me.ButtonQ = New System.Windows.Forms.Button
        Me.ButtonW = New System.Windows.Forms.Button
        Me.ButtonE = New System.Windows.Forms.Button
        Me.ButtonR = New System.Windows.Forms.Button
        Me.ButtonT = New System.Windows.Forms.Button
        Me.ButtonY = New System.Windows.Forms.Button
        Me.ButtonU = New System.Windows.Forms.Button
        Me.ButtonI = New System.Windows.Forms.Button
        Me.ButtonO = New System.Windows.Forms.Button
        Me.ButtonP = New System.Windows.Forms.Button
        Me.ButtonA = New System.Windows.Forms.Button
        Me.ButtonS = New System.Windows.Forms.Button
        Me.ButtonD = New System.Windows.Forms.Button
        Me.ButtonF = New System.Windows.Forms.Button
        Me.ButtonG = New System.Windows.Forms.Button
        Me.ButtonH = New System.Windows.Forms.Button
        Me.ButtonJ = New System.Windows.Forms.Button
        Me.ButtonK = New System.Windows.Forms.Button
        Me.ButtonL = New System.Windows.Forms.Button
        Me.ButtonZ = New System.Windows.Forms.Button
        Me.ButtonX = New System.Windows.Forms.Button
        Me.ButtonC = New System.Windows.Forms.Button
        Me.ButtonV = New System.Windows.Forms.Button
        Me.ButtonB = New System.Windows.Forms.Button
        Me.ButtonN = New System.Windows.Forms.Button
        Me.ButtonM = New System.Windows.Forms.Button
        Me.ButtonAt = New System.Windows.Forms.Button
        Me.ButtonFullStop = New System.Windows.Forms.Button
        Me.ButtonHyphen = New System.Windows.Forms.Button
        Me.ButtonUnderScore = New System.Windows.Forms.Button
        Me.ButtonSpace = New System.Windows.Forms.Button
        Me.TextBoxSurname = New System.Windows.Forms.TextBox
        Me.LabelLastName = New System.Windows.Forms.Label
        Me.ButtonBackSpace = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button0 = New System.Windows.Forms.Button
        Me.LabelFirstName = New System.Windows.Forms.Label
        Me.TextBoxFirstName = New System.Windows.Forms.TextBox
        Me.LabelIDCode = New System.Windows.Forms.Label
        Me.TextBoxIDCode = New System.Windows.Forms.TextBox
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.ButtonKeyboardToggle = New System.Windows.Forms.Button
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.LabelCopyright = New System.Windows.Forms.Label
        Me.LabelObleTia = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LabelSite
        '
        Me.LabelSite.AccessibleDescription = resources.GetString("LabelSite.AccessibleDescription")
        Me.LabelSite.AccessibleName = resources.GetString("LabelSite.AccessibleName")
        Me.LabelSite.Anchor = CType(resources.GetObject("LabelSite.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelSite.AutoSize = CType(resources.GetObject("LabelSite.AutoSize"), Boolean)
        Me.LabelSite.BackColor = System.Drawing.Color.Transparent
        Me.LabelSite.Dock = CType(resources.GetObject("LabelSite.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelSite.Enabled = CType(resources.GetObject("LabelSite.Enabled"), Boolean)
        Me.LabelSite.Font = CType(resources.GetObject("LabelSite.Font"), System.Drawing.Font)
        Me.LabelSite.ForeColor = System.Drawing.Color.Black
        Me.LabelSite.Image = CType(resources.GetObject("LabelSite.Image"), System.Drawing.Image)
        Me.LabelSite.ImageAlign = CType(resources.GetObject("LabelSite.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelSite.ImageIndex = CType(resources.GetObject("LabelSite.ImageIndex"), Integer)
        Me.LabelSite.ImeMode = CType(resources.GetObject("LabelSite.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelSite.Location = CType(resources.GetObject("LabelSite.Location"), System.Drawing.Point)
        Me.LabelSite.Name = "LabelSite"
        Me.LabelSite.RightToLeft = CType(resources.GetObject("LabelSite.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelSite.Size = CType(resources.GetObject("LabelSite.Size"), System.Drawing.Size)
        Me.LabelSite.TabIndex = CType(resources.GetObject("LabelSite.TabIndex"), Integer)
        Me.LabelSite.Text = resources.GetString("LabelSite.Text")
        Me.LabelSite.TextAlign = CType(resources.GetObject("LabelSite.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelSite.Visible = CType(resources.GetObject("LabelSite.Visible"), Boolean)
        '
        'ButtonQ
        '
        Me.ButtonQ.AccessibleDescription = resources.GetString("ButtonQ.AccessibleDescription")
        Me.ButtonQ.AccessibleName = resources.GetString("ButtonQ.AccessibleName")
        Me.ButtonQ.Anchor = CType(resources.GetObject("ButtonQ.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonQ.BackgroundImage = CType(resources.GetObject("ButtonQ.BackgroundImage"), System.Drawing.Image)
        Me.ButtonQ.Dock = CType(resources.GetObject("ButtonQ.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonQ.Enabled = CType(resources.GetObject("ButtonQ.Enabled"), Boolean)
        Me.ButtonQ.FlatStyle = CType(resources.GetObject("ButtonQ.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonQ.Font = CType(resources.GetObject("ButtonQ.Font"), System.Drawing.Font)
        Me.ButtonQ.ForeColor = System.Drawing.Color.Black
        Me.ButtonQ.Image = CType(resources.GetObject("ButtonQ.Image"), System.Drawing.Image)
        Me.ButtonQ.ImageAlign = CType(resources.GetObject("ButtonQ.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonQ.ImageIndex = CType(resources.GetObject("ButtonQ.ImageIndex"), Integer)
        Me.ButtonQ.ImeMode = CType(resources.GetObject("ButtonQ.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonQ.Location = CType(resources.GetObject("ButtonQ.Location"), System.Drawing.Point)
        Me.ButtonQ.Name = "ButtonQ"
        Me.ButtonQ.RightToLeft = CType(resources.GetObject("ButtonQ.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonQ.Size = CType(resources.GetObject("ButtonQ.Size"), System.Drawing.Size)
        Me.ButtonQ.TabIndex = CType(resources.GetObject("ButtonQ.TabIndex"), Integer)
        Me.ButtonQ.Text = resources.GetString("ButtonQ.Text")
        Me.ButtonQ.TextAlign = CType(resources.GetObject("ButtonQ.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonQ.Visible = CType(resources.GetObject("ButtonQ.Visible"), Boolean)
        '
        'ButtonW
        '
        Me.ButtonW.AccessibleDescription = resources.GetString("ButtonW.AccessibleDescription")
        Me.ButtonW.AccessibleName = resources.GetString("ButtonW.AccessibleName")
        Me.ButtonW.Anchor = CType(resources.GetObject("ButtonW.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonW.BackgroundImage = CType(resources.GetObject("ButtonW.BackgroundImage"), System.Drawing.Image)
        Me.ButtonW.Dock = CType(resources.GetObject("ButtonW.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonW.Enabled = CType(resources.GetObject("ButtonW.Enabled"), Boolean)
        Me.ButtonW.FlatStyle = CType(resources.GetObject("ButtonW.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonW.Font = CType(resources.GetObject("ButtonW.Font"), System.Drawing.Font)
        Me.ButtonW.ForeColor = System.Drawing.Color.Black
        Me.ButtonW.Image = CType(resources.GetObject("ButtonW.Image"), System.Drawing.Image)
        Me.ButtonW.ImageAlign = CType(resources.GetObject("ButtonW.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonW.ImageIndex = CType(resources.GetObject("ButtonW.ImageIndex"), Integer)
        Me.ButtonW.ImeMode = CType(resources.GetObject("ButtonW.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonW.Location = CType(resources.GetObject("ButtonW.Location"), System.Drawing.Point)
        Me.ButtonW.Name = "ButtonW"
        Me.ButtonW.RightToLeft = CType(resources.GetObject("ButtonW.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonW.Size = CType(resources.GetObject("ButtonW.Size"), System.Drawing.Size)
        Me.ButtonW.TabIndex = CType(resources.GetObject("ButtonW.TabIndex"), Integer)
        Me.ButtonW.Text = resources.GetString("ButtonW.Text")
        Me.ButtonW.TextAlign = CType(resources.GetObject("ButtonW.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonW.Visible = CType(resources.GetObject("ButtonW.Visible"), Boolean)
        '
        'ButtonE
        '
        Me.ButtonE.AccessibleDescription = resources.GetString("ButtonE.AccessibleDescription")
        Me.ButtonE.AccessibleName = resources.GetString("ButtonE.AccessibleName")
        Me.ButtonE.Anchor = CType(resources.GetObject("ButtonE.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonE.BackgroundImage = CType(resources.GetObject("ButtonE.BackgroundImage"), System.Drawing.Image)
        Me.ButtonE.Dock = CType(resources.GetObject("ButtonE.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonE.Enabled = CType(resources.GetObject("ButtonE.Enabled"), Boolean)
        Me.ButtonE.FlatStyle = CType(resources.GetObject("ButtonE.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonE.Font = CType(resources.GetObject("ButtonE.Font"), System.Drawing.Font)
        Me.ButtonE.ForeColor = System.Drawing.Color.Black
        Me.ButtonE.Image = CType(resources.GetObject("ButtonE.Image"), System.Drawing.Image)
        Me.ButtonE.ImageAlign = CType(resources.GetObject("ButtonE.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonE.ImageIndex = CType(resources.GetObject("ButtonE.ImageIndex"), Integer)
        Me.ButtonE.ImeMode = CType(resources.GetObject("ButtonE.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonE.Location = CType(resources.GetObject("ButtonE.Location"), System.Drawing.Point)
        Me.ButtonE.Name = "ButtonE"
        Me.ButtonE.RightToLeft = CType(resources.GetObject("ButtonE.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonE.Size = CType(resources.GetObject("ButtonE.Size"), System.Drawing.Size)
        Me.ButtonE.TabIndex = CType(resources.GetObject("ButtonE.TabIndex"), Integer)
        Me.ButtonE.Text = resources.GetString("ButtonE.Text")
        Me.ButtonE.TextAlign = CType(resources.GetObject("ButtonE.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonE.Visible = CType(resources.GetObject("ButtonE.Visible"), Boolean)
        '
        'ButtonR
        '
        Me.ButtonR.AccessibleDescription = resources.GetString("ButtonR.AccessibleDescription")
        Me.ButtonR.AccessibleName = resources.GetString("ButtonR.AccessibleName")
        Me.ButtonR.Anchor = CType(resources.GetObject("ButtonR.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonR.BackgroundImage = CType(resources.GetObject("ButtonR.BackgroundImage"), System.Drawing.Image)
        Me.ButtonR.Dock = CType(resources.GetObject("ButtonR.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonR.Enabled = CType(resources.GetObject("ButtonR.Enabled"), Boolean)
        Me.ButtonR.FlatStyle = CType(resources.GetObject("ButtonR.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonR.Font = CType(resources.GetObject("ButtonR.Font"), System.Drawing.Font)
        Me.ButtonR.ForeColor = System.Drawing.Color.Black
        Me.ButtonR.Image = CType(resources.GetObject("ButtonR.Image"), System.Drawing.Image)
        Me.ButtonR.ImageAlign = CType(resources.GetObject("ButtonR.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonR.ImageIndex = CType(resources.GetObject("ButtonR.ImageIndex"), Integer)
        Me.ButtonR.ImeMode = CType(resources.GetObject("ButtonR.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonR.Location = CType(resources.GetObject("ButtonR.Location"), System.Drawing.Point)
        Me.ButtonR.Name = "ButtonR"
        Me.ButtonR.RightToLeft = CType(resources.GetObject("ButtonR.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonR.Size = CType(resources.GetObject("ButtonR.Size"), System.Drawing.Size)
        Me.ButtonR.TabIndex = CType(resources.GetObject("ButtonR.TabIndex"), Integer)
        Me.ButtonR.Text = resources.GetString("ButtonR.Text")
        Me.ButtonR.TextAlign = CType(resources.GetObject("ButtonR.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonR.Visible = CType(resources.GetObject("ButtonR.Visible"), Boolean)
        '
        'ButtonT
        '
        Me.ButtonT.AccessibleDescription = resources.GetString("ButtonT.AccessibleDescription")
        Me.ButtonT.AccessibleName = resources.GetString("ButtonT.AccessibleName")
        Me.ButtonT.Anchor = CType(resources.GetObject("ButtonT.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonT.BackgroundImage = CType(resources.GetObject("ButtonT.BackgroundImage"), System.Drawing.Image)
        Me.ButtonT.Dock = CType(resources.GetObject("ButtonT.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonT.Enabled = CType(resources.GetObject("ButtonT.Enabled"), Boolean)
        Me.ButtonT.FlatStyle = CType(resources.GetObject("ButtonT.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonT.Font = CType(resources.GetObject("ButtonT.Font"), System.Drawing.Font)
        Me.ButtonT.ForeColor = System.Drawing.Color.Black
        Me.ButtonT.Image = CType(resources.GetObject("ButtonT.Image"), System.Drawing.Image)
        Me.ButtonT.ImageAlign = CType(resources.GetObject("ButtonT.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonT.ImageIndex = CType(resources.GetObject("ButtonT.ImageIndex"), Integer)
        Me.ButtonT.ImeMode = CType(resources.GetObject("ButtonT.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonT.Location = CType(resources.GetObject("ButtonT.Location"), System.Drawing.Point)
        Me.ButtonT.Name = "ButtonT"
        Me.ButtonT.RightToLeft = CType(resources.GetObject("ButtonT.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonT.Size = CType(resources.GetObject("ButtonT.Size"), System.Drawing.Size)
        Me.ButtonT.TabIndex = CType(resources.GetObject("ButtonT.TabIndex"), Integer)
        Me.ButtonT.Text = resources.GetString("ButtonT.Text")
        Me.ButtonT.TextAlign = CType(resources.GetObject("ButtonT.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonT.Visible = CType(resources.GetObject("ButtonT.Visible"), Boolean)
        '
        'ButtonY
        '
        Me.ButtonY.AccessibleDescription = resources.GetString("ButtonY.AccessibleDescription")
        Me.ButtonY.AccessibleName = resources.GetString("ButtonY.AccessibleName")
        Me.ButtonY.Anchor = CType(resources.GetObject("ButtonY.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonY.BackgroundImage = CType(resources.GetObject("ButtonY.BackgroundImage"), System.Drawing.Image)
        Me.ButtonY.Dock = CType(resources.GetObject("ButtonY.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonY.Enabled = CType(resources.GetObject("ButtonY.Enabled"), Boolean)
        Me.ButtonY.FlatStyle = CType(resources.GetObject("ButtonY.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonY.Font = CType(resources.GetObject("ButtonY.Font"), System.Drawing.Font)
        Me.ButtonY.ForeColor = System.Drawing.Color.Black
        Me.ButtonY.Image = CType(resources.GetObject("ButtonY.Image"), System.Drawing.Image)
        Me.ButtonY.ImageAlign = CType(resources.GetObject("ButtonY.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonY.ImageIndex = CType(resources.GetObject("ButtonY.ImageIndex"), Integer)
        Me.ButtonY.ImeMode = CType(resources.GetObject("ButtonY.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonY.Location = CType(resources.GetObject("ButtonY.Location"), System.Drawing.Point)
        Me.ButtonY.Name = "ButtonY"
        Me.ButtonY.RightToLeft = CType(resources.GetObject("ButtonY.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonY.Size = CType(resources.GetObject("ButtonY.Size"), System.Drawing.Size)
        Me.ButtonY.TabIndex = CType(resources.GetObject("ButtonY.TabIndex"), Integer)
        Me.ButtonY.Text = resources.GetString("ButtonY.Text")
        Me.ButtonY.TextAlign = CType(resources.GetObject("ButtonY.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonY.Visible = CType(resources.GetObject("ButtonY.Visible"), Boolean)
        '
        'ButtonU
        '
        Me.ButtonU.AccessibleDescription = resources.GetString("ButtonU.AccessibleDescription")
        Me.ButtonU.AccessibleName = resources.GetString("ButtonU.AccessibleName")
        Me.ButtonU.Anchor = CType(resources.GetObject("ButtonU.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonU.BackgroundImage = CType(resources.GetObject("ButtonU.BackgroundImage"), System.Drawing.Image)
        Me.ButtonU.Dock = CType(resources.GetObject("ButtonU.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonU.Enabled = CType(resources.GetObject("ButtonU.Enabled"), Boolean)
        Me.ButtonU.FlatStyle = CType(resources.GetObject("ButtonU.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonU.Font = CType(resources.GetObject("ButtonU.Font"), System.Drawing.Font)
        Me.ButtonU.ForeColor = System.Drawing.Color.Black
        Me.ButtonU.Image = CType(resources.GetObject("ButtonU.Image"), System.Drawing.Image)
        Me.ButtonU.ImageAlign = CType(resources.GetObject("ButtonU.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonU.ImageIndex = CType(resources.GetObject("ButtonU.ImageIndex"), Integer)
        Me.ButtonU.ImeMode = CType(resources.GetObject("ButtonU.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonU.Location = CType(resources.GetObject("ButtonU.Location"), System.Drawing.Point)
        Me.ButtonU.Name = "ButtonU"
        Me.ButtonU.RightToLeft = CType(resources.GetObject("ButtonU.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonU.Size = CType(resources.GetObject("ButtonU.Size"), System.Drawing.Size)
        Me.ButtonU.TabIndex = CType(resources.GetObject("ButtonU.TabIndex"), Integer)
        Me.ButtonU.Text = resources.GetString("ButtonU.Text")
        Me.ButtonU.TextAlign = CType(resources.GetObject("ButtonU.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonU.Visible = CType(resources.GetObject("ButtonU.Visible"), Boolean)
        '
        'ButtonI
        '
        Me.ButtonI.AccessibleDescription = resources.GetString("ButtonI.AccessibleDescription")
        Me.ButtonI.AccessibleName = resources.GetString("ButtonI.AccessibleName")
        Me.ButtonI.Anchor = CType(resources.GetObject("ButtonI.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonI.BackgroundImage = CType(resources.GetObject("ButtonI.BackgroundImage"), System.Drawing.Image)
        Me.ButtonI.Dock = CType(resources.GetObject("ButtonI.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonI.Enabled = CType(resources.GetObject("ButtonI.Enabled"), Boolean)
        Me.ButtonI.FlatStyle = CType(resources.GetObject("ButtonI.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonI.Font = CType(resources.GetObject("ButtonI.Font"), System.Drawing.Font)
        Me.ButtonI.ForeColor = System.Drawing.Color.Black
        Me.ButtonI.Image = CType(resources.GetObject("ButtonI.Image"), System.Drawing.Image)
        Me.ButtonI.ImageAlign = CType(resources.GetObject("ButtonI.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonI.ImageIndex = CType(resources.GetObject("ButtonI.ImageIndex"), Integer)
        Me.ButtonI.ImeMode = CType(resources.GetObject("ButtonI.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonI.Location = CType(resources.GetObject("ButtonI.Location"), System.Drawing.Point)
        Me.ButtonI.Name = "ButtonI"
        Me.ButtonI.RightToLeft = CType(resources.GetObject("ButtonI.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonI.Size = CType(resources.GetObject("ButtonI.Size"), System.Drawing.Size)
        Me.ButtonI.TabIndex = CType(resources.GetObject("ButtonI.TabIndex"), Integer)
        Me.ButtonI.Text = resources.GetString("ButtonI.Text")
        Me.ButtonI.TextAlign = CType(resources.GetObject("ButtonI.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonI.Visible = CType(resources.GetObject("ButtonI.Visible"), Boolean)
        '
        'ButtonO
        '
        Me.ButtonO.AccessibleDescription = resources.GetString("ButtonO.AccessibleDescription")
        Me.ButtonO.AccessibleName = resources.GetString("ButtonO.AccessibleName")
        Me.ButtonO.Anchor = CType(resources.GetObject("ButtonO.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonO.BackgroundImage = CType(resources.GetObject("ButtonO.BackgroundImage"), System.Drawing.Image)
        Me.ButtonO.Dock = CType(resources.GetObject("ButtonO.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonO.Enabled = CType(resources.GetObject("ButtonO.Enabled"), Boolean)
        Me.ButtonO.FlatStyle = CType(resources.GetObject("ButtonO.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonO.Font = CType(resources.GetObject("ButtonO.Font"), System.Drawing.Font)
        Me.ButtonO.ForeColor = System.Drawing.Color.Black
        Me.ButtonO.Image = CType(resources.GetObject("ButtonO.Image"), System.Drawing.Image)
        Me.ButtonO.ImageAlign = CType(resources.GetObject("ButtonO.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonO.ImageIndex = CType(resources.GetObject("ButtonO.ImageIndex"), Integer)
        Me.ButtonO.ImeMode = CType(resources.GetObject("ButtonO.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonO.Location = CType(resources.GetObject("ButtonO.Location"), System.Drawing.Point)
        Me.ButtonO.Name = "ButtonO"
        Me.ButtonO.RightToLeft = CType(resources.GetObject("ButtonO.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonO.Size = CType(resources.GetObject("ButtonO.Size"), System.Drawing.Size)
        Me.ButtonO.TabIndex = CType(resources.GetObject("ButtonO.TabIndex"), Integer)
        Me.ButtonO.Text = resources.GetString("ButtonO.Text")
        Me.ButtonO.TextAlign = CType(resources.GetObject("ButtonO.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonO.Visible = CType(resources.GetObject("ButtonO.Visible"), Boolean)
        '
        'ButtonP
        '
        Me.ButtonP.AccessibleDescription = resources.GetString("ButtonP.AccessibleDescription")
        Me.ButtonP.AccessibleName = resources.GetString("ButtonP.AccessibleName")
        Me.ButtonP.Anchor = CType(resources.GetObject("ButtonP.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonP.BackgroundImage = CType(resources.GetObject("ButtonP.BackgroundImage"), System.Drawing.Image)
        Me.ButtonP.Dock = CType(resources.GetObject("ButtonP.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonP.Enabled = CType(resources.GetObject("ButtonP.Enabled"), Boolean)
        Me.ButtonP.FlatStyle = CType(resources.GetObject("ButtonP.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonP.Font = CType(resources.GetObject("ButtonP.Font"), System.Drawing.Font)
        Me.ButtonP.ForeColor = System.Drawing.Color.Black
        Me.ButtonP.Image = CType(resources.GetObject("ButtonP.Image"), System.Drawing.Image)
        Me.ButtonP.ImageAlign = CType(resources.GetObject("ButtonP.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonP.ImageIndex = CType(resources.GetObject("ButtonP.ImageIndex"), Integer)
        Me.ButtonP.ImeMode = CType(resources.GetObject("ButtonP.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonP.Location = CType(resources.GetObject("ButtonP.Location"), System.Drawing.Point)
        Me.ButtonP.Name = "ButtonP"
        Me.ButtonP.RightToLeft = CType(resources.GetObject("ButtonP.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonP.Size = CType(resources.GetObject("ButtonP.Size"), System.Drawing.Size)
        Me.ButtonP.TabIndex = CType(resources.GetObject("ButtonP.TabIndex"), Integer)
        Me.ButtonP.Text = resources.GetString("ButtonP.Text")
        Me.ButtonP.TextAlign = CType(resources.GetObject("ButtonP.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonP.Visible = CType(resources.GetObject("ButtonP.Visible"), Boolean)
        '
        'ButtonA
        '
        Me.ButtonA.AccessibleDescription = resources.GetString("ButtonA.AccessibleDescription")
        Me.ButtonA.AccessibleName = resources.GetString("ButtonA.AccessibleName")
        Me.ButtonA.Anchor = CType(resources.GetObject("ButtonA.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonA.BackgroundImage = CType(resources.GetObject("ButtonA.BackgroundImage"), System.Drawing.Image)
        Me.ButtonA.Dock = CType(resources.GetObject("ButtonA.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonA.Enabled = CType(resources.GetObject("ButtonA.Enabled"), Boolean)
        Me.ButtonA.FlatStyle = CType(resources.GetObject("ButtonA.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonA.Font = CType(resources.GetObject("ButtonA.Font"), System.Drawing.Font)
        Me.ButtonA.ForeColor = System.Drawing.Color.Black
        Me.ButtonA.Image = CType(resources.GetObject("ButtonA.Image"), System.Drawing.Image)
        Me.ButtonA.ImageAlign = CType(resources.GetObject("ButtonA.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonA.ImageIndex = CType(resources.GetObject("ButtonA.ImageIndex"), Integer)
        Me.ButtonA.ImeMode = CType(resources.GetObject("ButtonA.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonA.Location = CType(resources.GetObject("ButtonA.Location"), System.Drawing.Point)
        Me.ButtonA.Name = "ButtonA"
        Me.ButtonA.RightToLeft = CType(resources.GetObject("ButtonA.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonA.Size = CType(resources.GetObject("ButtonA.Size"), System.Drawing.Size)
        Me.ButtonA.TabIndex = CType(resources.GetObject("ButtonA.TabIndex"), Integer)
        Me.ButtonA.Text = resources.GetString("ButtonA.Text")
        Me.ButtonA.TextAlign = CType(resources.GetObject("ButtonA.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonA.Visible = CType(resources.GetObject("ButtonA.Visible"), Boolean)
        '
        'ButtonS
        '
        Me.ButtonS.AccessibleDescription = resources.GetString("ButtonS.AccessibleDescription")
        Me.ButtonS.AccessibleName = resources.GetString("ButtonS.AccessibleName")
        Me.ButtonS.Anchor = CType(resources.GetObject("ButtonS.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonS.BackgroundImage = CType(resources.GetObject("ButtonS.BackgroundImage"), System.Drawing.Image)
        Me.ButtonS.Dock = CType(resources.GetObject("ButtonS.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonS.Enabled = CType(resources.GetObject("ButtonS.Enabled"), Boolean)
        Me.ButtonS.FlatStyle = CType(resources.GetObject("ButtonS.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonS.Font = CType(resources.GetObject("ButtonS.Font"), System.Drawing.Font)
        Me.ButtonS.ForeColor = System.Drawing.Color.Black
        Me.ButtonS.Image = CType(resources.GetObject("ButtonS.Image"), System.Drawing.Image)
        Me.ButtonS.ImageAlign = CType(resources.GetObject("ButtonS.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonS.ImageIndex = CType(resources.GetObject("ButtonS.ImageIndex"), Integer)
        Me.ButtonS.ImeMode = CType(resources.GetObject("ButtonS.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonS.Location = CType(resources.GetObject("ButtonS.Location"), System.Drawing.Point)
        Me.ButtonS.Name = "ButtonS"
        Me.ButtonS.RightToLeft = CType(resources.GetObject("ButtonS.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonS.Size = CType(resources.GetObject("ButtonS.Size"), System.Drawing.Size)
        Me.ButtonS.TabIndex = CType(resources.GetObject("ButtonS.TabIndex"), Integer)
        Me.ButtonS.Text = resources.GetString("ButtonS.Text")
        Me.ButtonS.TextAlign = CType(resources.GetObject("ButtonS.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonS.Visible = CType(resources.GetObject("ButtonS.Visible"), Boolean)
        '
        'ButtonD
        '
        Me.ButtonD.AccessibleDescription = resources.GetString("ButtonD.AccessibleDescription")
        Me.ButtonD.AccessibleName = resources.GetString("ButtonD.AccessibleName")
        Me.ButtonD.Anchor = CType(resources.GetObject("ButtonD.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonD.BackgroundImage = CType(resources.GetObject("ButtonD.BackgroundImage"), System.Drawing.Image)
        Me.ButtonD.Dock = CType(resources.GetObject("ButtonD.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonD.Enabled = CType(resources.GetObject("ButtonD.Enabled"), Boolean)
        Me.ButtonD.FlatStyle = CType(resources.GetObject("ButtonD.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonD.Font = CType(resources.GetObject("ButtonD.Font"), System.Drawing.Font)
        Me.ButtonD.ForeColor = System.Drawing.Color.Black
        Me.ButtonD.Image = CType(resources.GetObject("ButtonD.Image"), System.Drawing.Image)
        Me.ButtonD.ImageAlign = CType(resources.GetObject("ButtonD.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonD.ImageIndex = CType(resources.GetObject("ButtonD.ImageIndex"), Integer)
        Me.ButtonD.ImeMode = CType(resources.GetObject("ButtonD.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonD.Location = CType(resources.GetObject("ButtonD.Location"), System.Drawing.Point)
        Me.ButtonD.Name = "ButtonD"
        Me.ButtonD.RightToLeft = CType(resources.GetObject("ButtonD.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonD.Size = CType(resources.GetObject("ButtonD.Size"), System.Drawing.Size)
        Me.ButtonD.TabIndex = CType(resources.GetObject("ButtonD.TabIndex"), Integer)
        Me.ButtonD.Text = resources.GetString("ButtonD.Text")
        Me.ButtonD.TextAlign = CType(resources.GetObject("ButtonD.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonD.Visible = CType(resources.GetObject("ButtonD.Visible"), Boolean)
        '
        'ButtonF
        '
        Me.ButtonF.AccessibleDescription = resources.GetString("ButtonF.AccessibleDescription")
        Me.ButtonF.AccessibleName = resources.GetString("ButtonF.AccessibleName")
        Me.ButtonF.Anchor = CType(resources.GetObject("ButtonF.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonF.BackgroundImage = CType(resources.GetObject("ButtonF.BackgroundImage"), System.Drawing.Image)
        Me.ButtonF.Dock = CType(resources.GetObject("ButtonF.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonF.Enabled = CType(resources.GetObject("ButtonF.Enabled"), Boolean)
        Me.ButtonF.FlatStyle = CType(resources.GetObject("ButtonF.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonF.Font = CType(resources.GetObject("ButtonF.Font"), System.Drawing.Font)
        Me.ButtonF.ForeColor = System.Drawing.Color.Black
        Me.ButtonF.Image = CType(resources.GetObject("ButtonF.Image"), System.Drawing.Image)
        Me.ButtonF.ImageAlign = CType(resources.GetObject("ButtonF.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonF.ImageIndex = CType(resources.GetObject("ButtonF.ImageIndex"), Integer)
        Me.ButtonF.ImeMode = CType(resources.GetObject("ButtonF.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonF.Location = CType(resources.GetObject("ButtonF.Location"), System.Drawing.Point)
        Me.ButtonF.Name = "ButtonF"
        Me.ButtonF.RightToLeft = CType(resources.GetObject("ButtonF.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonF.Size = CType(resources.GetObject("ButtonF.Size"), System.Drawing.Size)
        Me.ButtonF.TabIndex = CType(resources.GetObject("ButtonF.TabIndex"), Integer)
        Me.ButtonF.Text = resources.GetString("ButtonF.Text")
        Me.ButtonF.TextAlign = CType(resources.GetObject("ButtonF.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonF.Visible = CType(resources.GetObject("ButtonF.Visible"), Boolean)
        '
        'ButtonG
        '
        Me.ButtonG.AccessibleDescription = resources.GetString("ButtonG.AccessibleDescription")
        Me.ButtonG.AccessibleName = resources.GetString("ButtonG.AccessibleName")
        Me.ButtonG.Anchor = CType(resources.GetObject("ButtonG.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonG.BackgroundImage = CType(resources.GetObject("ButtonG.BackgroundImage"), System.Drawing.Image)
        Me.ButtonG.Dock = CType(resources.GetObject("ButtonG.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonG.Enabled = CType(resources.GetObject("ButtonG.Enabled"), Boolean)
        Me.ButtonG.FlatStyle = CType(resources.GetObject("ButtonG.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonG.Font = CType(resources.GetObject("ButtonG.Font"), System.Drawing.Font)
        Me.ButtonG.ForeColor = System.Drawing.Color.Black
        Me.ButtonG.Image = CType(resources.GetObject("ButtonG.Image"), System.Drawing.Image)
        Me.ButtonG.ImageAlign = CType(resources.GetObject("ButtonG.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonG.ImageIndex = CType(resources.GetObject("ButtonG.ImageIndex"), Integer)
        Me.ButtonG.ImeMode = CType(resources.GetObject("ButtonG.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonG.Location = CType(resources.GetObject("ButtonG.Location"), System.Drawing.Point)
        Me.ButtonG.Name = "ButtonG"
        Me.ButtonG.RightToLeft = CType(resources.GetObject("ButtonG.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonG.Size = CType(resources.GetObject("ButtonG.Size"), System.Drawing.Size)
        Me.ButtonG.TabIndex = CType(resources.GetObject("ButtonG.TabIndex"), Integer)
        Me.ButtonG.Text = resources.GetString("ButtonG.Text")
        Me.ButtonG.TextAlign = CType(resources.GetObject("ButtonG.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonG.Visible = CType(resources.GetObject("ButtonG.Visible"), Boolean)
        '
        'ButtonH
        '
        Me.ButtonH.AccessibleDescription = resources.GetString("ButtonH.AccessibleDescription")
        Me.ButtonH.AccessibleName = resources.GetString("ButtonH.AccessibleName")
        Me.ButtonH.Anchor = CType(resources.GetObject("ButtonH.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonH.BackgroundImage = CType(resources.GetObject("ButtonH.BackgroundImage"), System.Drawing.Image)
        Me.ButtonH.Dock = CType(resources.GetObject("ButtonH.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonH.Enabled = CType(resources.GetObject("ButtonH.Enabled"), Boolean)
        Me.ButtonH.FlatStyle = CType(resources.GetObject("ButtonH.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonH.Font = CType(resources.GetObject("ButtonH.Font"), System.Drawing.Font)
        Me.ButtonH.ForeColor = System.Drawing.Color.Black
        Me.ButtonH.Image = CType(resources.GetObject("ButtonH.Image"), System.Drawing.Image)
        Me.ButtonH.ImageAlign = CType(resources.GetObject("ButtonH.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonH.ImageIndex = CType(resources.GetObject("ButtonH.ImageIndex"), Integer)
        Me.ButtonH.ImeMode = CType(resources.GetObject("ButtonH.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonH.Location = CType(resources.GetObject("ButtonH.Location"), System.Drawing.Point)
        Me.ButtonH.Name = "ButtonH"
        Me.ButtonH.RightToLeft = CType(resources.GetObject("ButtonH.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonH.Size = CType(resources.GetObject("ButtonH.Size"), System.Drawing.Size)
        Me.ButtonH.TabIndex = CType(resources.GetObject("ButtonH.TabIndex"), Integer)
        Me.ButtonH.Text = resources.GetString("ButtonH.Text")
        Me.ButtonH.TextAlign = CType(resources.GetObject("ButtonH.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonH.Visible = CType(resources.GetObject("ButtonH.Visible"), Boolean)
        '
        'ButtonJ
        '
        Me.ButtonJ.AccessibleDescription = resources.GetString("ButtonJ.AccessibleDescription")
        Me.ButtonJ.AccessibleName = resources.GetString("ButtonJ.AccessibleName")
        Me.ButtonJ.Anchor = CType(resources.GetObject("ButtonJ.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonJ.BackgroundImage = CType(resources.GetObject("ButtonJ.BackgroundImage"), System.Drawing.Image)
        Me.ButtonJ.Dock = CType(resources.GetObject("ButtonJ.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonJ.Enabled = CType(resources.GetObject("ButtonJ.Enabled"), Boolean)
        Me.ButtonJ.FlatStyle = CType(resources.GetObject("ButtonJ.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonJ.Font = CType(resources.GetObject("ButtonJ.Font"), System.Drawing.Font)
        Me.ButtonJ.ForeColor = System.Drawing.Color.Black
        Me.ButtonJ.Image = CType(resources.GetObject("ButtonJ.Image"), System.Drawing.Image)
        Me.ButtonJ.ImageAlign = CType(resources.GetObject("ButtonJ.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonJ.ImageIndex = CType(resources.GetObject("ButtonJ.ImageIndex"), Integer)
        Me.ButtonJ.ImeMode = CType(resources.GetObject("ButtonJ.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonJ.Location = CType(resources.GetObject("ButtonJ.Location"), System.Drawing.Point)
        Me.ButtonJ.Name = "ButtonJ"
        Me.ButtonJ.RightToLeft = CType(resources.GetObject("ButtonJ.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonJ.Size = CType(resources.GetObject("ButtonJ.Size"), System.Drawing.Size)
        Me.ButtonJ.TabIndex = CType(resources.GetObject("ButtonJ.TabIndex"), Integer)
        Me.ButtonJ.Text = resources.GetString("ButtonJ.Text")
        Me.ButtonJ.TextAlign = CType(resources.GetObject("ButtonJ.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonJ.Visible = CType(resources.GetObject("ButtonJ.Visible"), Boolean)
        '
        'ButtonK
        '
        Me.ButtonK.AccessibleDescription = resources.GetString("ButtonK.AccessibleDescription")
        Me.ButtonK.AccessibleName = resources.GetString("ButtonK.AccessibleName")
        Me.ButtonK.Anchor = CType(resources.GetObject("ButtonK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonK.BackgroundImage = CType(resources.GetObject("ButtonK.BackgroundImage"), System.Drawing.Image)
        Me.ButtonK.Dock = CType(resources.GetObject("ButtonK.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonK.Enabled = CType(resources.GetObject("ButtonK.Enabled"), Boolean)
        Me.ButtonK.FlatStyle = CType(resources.GetObject("ButtonK.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonK.Font = CType(resources.GetObject("ButtonK.Font"), System.Drawing.Font)
        Me.ButtonK.ForeColor = System.Drawing.Color.Black
        Me.ButtonK.Image = CType(resources.GetObject("ButtonK.Image"), System.Drawing.Image)
        Me.ButtonK.ImageAlign = CType(resources.GetObject("ButtonK.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonK.ImageIndex = CType(resources.GetObject("ButtonK.ImageIndex"), Integer)
        Me.ButtonK.ImeMode = CType(resources.GetObject("ButtonK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonK.Location = CType(resources.GetObject("ButtonK.Location"), System.Drawing.Point)
        Me.ButtonK.Name = "ButtonK"
        Me.ButtonK.RightToLeft = CType(resources.GetObject("ButtonK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonK.Size = CType(resources.GetObject("ButtonK.Size"), System.Drawing.Size)
        Me.ButtonK.TabIndex = CType(resources.GetObject("ButtonK.TabIndex"), Integer)
        Me.ButtonK.Text = resources.GetString("ButtonK.Text")
        Me.ButtonK.TextAlign = CType(resources.GetObject("ButtonK.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonK.Visible = CType(resources.GetObject("ButtonK.Visible"), Boolean)
        '
        'ButtonL
        '
        Me.ButtonL.AccessibleDescription = resources.GetString("ButtonL.AccessibleDescription")
        Me.ButtonL.AccessibleName = resources.GetString("ButtonL.AccessibleName")
        Me.ButtonL.Anchor = CType(resources.GetObject("ButtonL.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonL.BackgroundImage = CType(resources.GetObject("ButtonL.BackgroundImage"), System.Drawing.Image)
        Me.ButtonL.Dock = CType(resources.GetObject("ButtonL.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonL.Enabled = CType(resources.GetObject("ButtonL.Enabled"), Boolean)
        Me.ButtonL.FlatStyle = CType(resources.GetObject("ButtonL.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonL.Font = CType(resources.GetObject("ButtonL.Font"), System.Drawing.Font)
        Me.ButtonL.ForeColor = System.Drawing.Color.Black
        Me.ButtonL.Image = CType(resources.GetObject("ButtonL.Image"), System.Drawing.Image)
        Me.ButtonL.ImageAlign = CType(resources.GetObject("ButtonL.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonL.ImageIndex = CType(resources.GetObject("ButtonL.ImageIndex"), Integer)
        Me.ButtonL.ImeMode = CType(resources.GetObject("ButtonL.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonL.Location = CType(resources.GetObject("ButtonL.Location"), System.Drawing.Point)
        Me.ButtonL.Name = "ButtonL"
        Me.ButtonL.RightToLeft = CType(resources.GetObject("ButtonL.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonL.Size = CType(resources.GetObject("ButtonL.Size"), System.Drawing.Size)
        Me.ButtonL.TabIndex = CType(resources.GetObject("ButtonL.TabIndex"), Integer)
        Me.ButtonL.Text = resources.GetString("ButtonL.Text")
        Me.ButtonL.TextAlign = CType(resources.GetObject("ButtonL.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonL.Visible = CType(resources.GetObject("ButtonL.Visible"), Boolean)
        '
        'ButtonZ
        '
        Me.ButtonZ.AccessibleDescription = resources.GetString("ButtonZ.AccessibleDescription")
        Me.ButtonZ.AccessibleName = resources.GetString("ButtonZ.AccessibleName")
        Me.ButtonZ.Anchor = CType(resources.GetObject("ButtonZ.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonZ.BackgroundImage = CType(resources.GetObject("ButtonZ.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZ.Dock = CType(resources.GetObject("ButtonZ.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonZ.Enabled = CType(resources.GetObject("ButtonZ.Enabled"), Boolean)
        Me.ButtonZ.FlatStyle = CType(resources.GetObject("ButtonZ.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonZ.Font = CType(resources.GetObject("ButtonZ.Font"), System.Drawing.Font)
        Me.ButtonZ.ForeColor = System.Drawing.Color.Black
        Me.ButtonZ.Image = CType(resources.GetObject("ButtonZ.Image"), System.Drawing.Image)
        Me.ButtonZ.ImageAlign = CType(resources.GetObject("ButtonZ.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonZ.ImageIndex = CType(resources.GetObject("ButtonZ.ImageIndex"), Integer)
        Me.ButtonZ.ImeMode = CType(resources.GetObject("ButtonZ.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonZ.Location = CType(resources.GetObject("ButtonZ.Location"), System.Drawing.Point)
        Me.ButtonZ.Name = "ButtonZ"
        Me.ButtonZ.RightToLeft = CType(resources.GetObject("ButtonZ.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonZ.Size = CType(resources.GetObject("ButtonZ.Size"), System.Drawing.Size)
        Me.ButtonZ.TabIndex = CType(resources.GetObject("ButtonZ.TabIndex"), Integer)
        Me.ButtonZ.Text = resources.GetString("ButtonZ.Text")
        Me.ButtonZ.TextAlign = CType(resources.GetObject("ButtonZ.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonZ.Visible = CType(resources.GetObject("ButtonZ.Visible"), Boolean)
        '
        'ButtonX
        '
        Me.ButtonX.AccessibleDescription = resources.GetString("ButtonX.AccessibleDescription")
        Me.ButtonX.AccessibleName = resources.GetString("ButtonX.AccessibleName")
        Me.ButtonX.Anchor = CType(resources.GetObject("ButtonX.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonX.BackgroundImage = CType(resources.GetObject("ButtonX.BackgroundImage"), System.Drawing.Image)
        Me.ButtonX.Dock = CType(resources.GetObject("ButtonX.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonX.Enabled = CType(resources.GetObject("ButtonX.Enabled"), Boolean)
        Me.ButtonX.FlatStyle = CType(resources.GetObject("ButtonX.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonX.Font = CType(resources.GetObject("ButtonX.Font"), System.Drawing.Font)
        Me.ButtonX.ForeColor = System.Drawing.Color.Black
        Me.ButtonX.Image = CType(resources.GetObject("ButtonX.Image"), System.Drawing.Image)
        Me.ButtonX.ImageAlign = CType(resources.GetObject("ButtonX.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonX.ImageIndex = CType(resources.GetObject("ButtonX.ImageIndex"), Integer)
        Me.ButtonX.ImeMode = CType(resources.GetObject("ButtonX.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonX.Location = CType(resources.GetObject("ButtonX.Location"), System.Drawing.Point)
        Me.ButtonX.Name = "ButtonX"
        Me.ButtonX.RightToLeft = CType(resources.GetObject("ButtonX.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonX.Size = CType(resources.GetObject("ButtonX.Size"), System.Drawing.Size)
        Me.ButtonX.TabIndex = CType(resources.GetObject("ButtonX.TabIndex"), Integer)
        Me.ButtonX.Text = resources.GetString("ButtonX.Text")
        Me.ButtonX.TextAlign = CType(resources.GetObject("ButtonX.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonX.Visible = CType(resources.GetObject("ButtonX.Visible"), Boolean)
        '
        'ButtonC
        '
        Me.ButtonC.AccessibleDescription = resources.GetString("ButtonC.AccessibleDescription")
        Me.ButtonC.AccessibleName = resources.GetString("ButtonC.AccessibleName")
        Me.ButtonC.Anchor = CType(resources.GetObject("ButtonC.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonC.BackgroundImage = CType(resources.GetObject("ButtonC.BackgroundImage"), System.Drawing.Image)
        Me.ButtonC.Dock = CType(resources.GetObject("ButtonC.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonC.Enabled = CType(resources.GetObject("ButtonC.Enabled"), Boolean)
        Me.ButtonC.FlatStyle = CType(resources.GetObject("ButtonC.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonC.Font = CType(resources.GetObject("ButtonC.Font"), System.Drawing.Font)
        Me.ButtonC.ForeColor = System.Drawing.Color.Black
        Me.ButtonC.Image = CType(resources.GetObject("ButtonC.Image"), System.Drawing.Image)
        Me.ButtonC.ImageAlign = CType(resources.GetObject("ButtonC.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonC.ImageIndex = CType(resources.GetObject("ButtonC.ImageIndex"), Integer)
        Me.ButtonC.ImeMode = CType(resources.GetObject("ButtonC.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonC.Location = CType(resources.GetObject("ButtonC.Location"), System.Drawing.Point)
        Me.ButtonC.Name = "ButtonC"
        Me.ButtonC.RightToLeft = CType(resources.GetObject("ButtonC.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonC.Size = CType(resources.GetObject("ButtonC.Size"), System.Drawing.Size)
        Me.ButtonC.TabIndex = CType(resources.GetObject("ButtonC.TabIndex"), Integer)
        Me.ButtonC.Text = resources.GetString("ButtonC.Text")
        Me.ButtonC.TextAlign = CType(resources.GetObject("ButtonC.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonC.Visible = CType(resources.GetObject("ButtonC.Visible"), Boolean)
        '
        'ButtonV
        '
        Me.ButtonV.AccessibleDescription = resources.GetString("ButtonV.AccessibleDescription")
        Me.ButtonV.AccessibleName = resources.GetString("ButtonV.AccessibleName")
        Me.ButtonV.Anchor = CType(resources.GetObject("ButtonV.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonV.BackgroundImage = CType(resources.GetObject("ButtonV.BackgroundImage"), System.Drawing.Image)
        Me.ButtonV.Dock = CType(resources.GetObject("ButtonV.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonV.Enabled = CType(resources.GetObject("ButtonV.Enabled"), Boolean)
        Me.ButtonV.FlatStyle = CType(resources.GetObject("ButtonV.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonV.Font = CType(resources.GetObject("ButtonV.Font"), System.Drawing.Font)
        Me.ButtonV.ForeColor = System.Drawing.Color.Black
        Me.ButtonV.Image = CType(resources.GetObject("ButtonV.Image"), System.Drawing.Image)
        Me.ButtonV.ImageAlign = CType(resources.GetObject("ButtonV.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonV.ImageIndex = CType(resources.GetObject("ButtonV.ImageIndex"), Integer)
        Me.ButtonV.ImeMode = CType(resources.GetObject("ButtonV.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonV.Location = CType(resources.GetObject("ButtonV.Location"), System.Drawing.Point)
        Me.ButtonV.Name = "ButtonV"
        Me.ButtonV.RightToLeft = CType(resources.GetObject("ButtonV.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonV.Size = CType(resources.GetObject("ButtonV.Size"), System.Drawing.Size)
        Me.ButtonV.TabIndex = CType(resources.GetObject("ButtonV.TabIndex"), Integer)
        Me.ButtonV.Text = resources.GetString("ButtonV.Text")
        Me.ButtonV.TextAlign = CType(resources.GetObject("ButtonV.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonV.Visible = CType(resources.GetObject("ButtonV.Visible"), Boolean)
        '
        'ButtonB
        '
        Me.ButtonB.AccessibleDescription = resources.GetString("ButtonB.AccessibleDescription")
        Me.ButtonB.AccessibleName = resources.GetString("ButtonB.AccessibleName")
        Me.ButtonB.Anchor = CType(resources.GetObject("ButtonB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonB.BackgroundImage = CType(resources.GetObject("ButtonB.BackgroundImage"), System.Drawing.Image)
        Me.ButtonB.Dock = CType(resources.GetObject("ButtonB.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonB.Enabled = CType(resources.GetObject("ButtonB.Enabled"), Boolean)
        Me.ButtonB.FlatStyle = CType(resources.GetObject("ButtonB.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonB.Font = CType(resources.GetObject("ButtonB.Font"), System.Drawing.Font)
        Me.ButtonB.ForeColor = System.Drawing.Color.Black
        Me.ButtonB.Image = CType(resources.GetObject("ButtonB.Image"), System.Drawing.Image)
        Me.ButtonB.ImageAlign = CType(resources.GetObject("ButtonB.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonB.ImageIndex = CType(resources.GetObject("ButtonB.ImageIndex"), Integer)
        Me.ButtonB.ImeMode = CType(resources.GetObject("ButtonB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonB.Location = CType(resources.GetObject("ButtonB.Location"), System.Drawing.Point)
        Me.ButtonB.Name = "ButtonB"
        Me.ButtonB.RightToLeft = CType(resources.GetObject("ButtonB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonB.Size = CType(resources.GetObject("ButtonB.Size"), System.Drawing.Size)
        Me.ButtonB.TabIndex = CType(resources.GetObject("ButtonB.TabIndex"), Integer)
        Me.ButtonB.Text = resources.GetString("ButtonB.Text")
        Me.ButtonB.TextAlign = CType(resources.GetObject("ButtonB.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonB.Visible = CType(resources.GetObject("ButtonB.Visible"), Boolean)
        '
        'ButtonN
        '
        Me.ButtonN.AccessibleDescription = resources.GetString("ButtonN.AccessibleDescription")
        Me.ButtonN.AccessibleName = resources.GetString("ButtonN.AccessibleName")
        Me.ButtonN.Anchor = CType(resources.GetObject("ButtonN.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonN.BackgroundImage = CType(resources.GetObject("ButtonN.BackgroundImage"), System.Drawing.Image)
        Me.ButtonN.Dock = CType(resources.GetObject("ButtonN.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonN.Enabled = CType(resources.GetObject("ButtonN.Enabled"), Boolean)
        Me.ButtonN.FlatStyle = CType(resources.GetObject("ButtonN.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonN.Font = CType(resources.GetObject("ButtonN.Font"), System.Drawing.Font)
        Me.ButtonN.ForeColor = System.Drawing.Color.Black
        Me.ButtonN.Image = CType(resources.GetObject("ButtonN.Image"), System.Drawing.Image)
        Me.ButtonN.ImageAlign = CType(resources.GetObject("ButtonN.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonN.ImageIndex = CType(resources.GetObject("ButtonN.ImageIndex"), Integer)
        Me.ButtonN.ImeMode = CType(resources.GetObject("ButtonN.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonN.Location = CType(resources.GetObject("ButtonN.Location"), System.Drawing.Point)
        Me.ButtonN.Name = "ButtonN"
        Me.ButtonN.RightToLeft = CType(resources.GetObject("ButtonN.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonN.Size = CType(resources.GetObject("ButtonN.Size"), System.Drawing.Size)
        Me.ButtonN.TabIndex = CType(resources.GetObject("ButtonN.TabIndex"), Integer)
        Me.ButtonN.Text = resources.GetString("ButtonN.Text")
        Me.ButtonN.TextAlign = CType(resources.GetObject("ButtonN.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonN.Visible = CType(resources.GetObject("ButtonN.Visible"), Boolean)
        '
        'ButtonM
        '
        Me.ButtonM.AccessibleDescription = resources.GetString("ButtonM.AccessibleDescription")
        Me.ButtonM.AccessibleName = resources.GetString("ButtonM.AccessibleName")
        Me.ButtonM.Anchor = CType(resources.GetObject("ButtonM.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonM.BackgroundImage = CType(resources.GetObject("ButtonM.BackgroundImage"), System.Drawing.Image)
        Me.ButtonM.Dock = CType(resources.GetObject("ButtonM.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonM.Enabled = CType(resources.GetObject("ButtonM.Enabled"), Boolean)
        Me.ButtonM.FlatStyle = CType(resources.GetObject("ButtonM.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonM.Font = CType(resources.GetObject("ButtonM.Font"), System.Drawing.Font)
        Me.ButtonM.ForeColor = System.Drawing.Color.Black
        Me.ButtonM.Image = CType(resources.GetObject("ButtonM.Image"), System.Drawing.Image)
        Me.ButtonM.ImageAlign = CType(resources.GetObject("ButtonM.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonM.ImageIndex = CType(resources.GetObject("ButtonM.ImageIndex"), Integer)
        Me.ButtonM.ImeMode = CType(resources.GetObject("ButtonM.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonM.Location = CType(resources.GetObject("ButtonM.Location"), System.Drawing.Point)
        Me.ButtonM.Name = "ButtonM"
        Me.ButtonM.RightToLeft = CType(resources.GetObject("ButtonM.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonM.Size = CType(resources.GetObject("ButtonM.Size"), System.Drawing.Size)
        Me.ButtonM.TabIndex = CType(resources.GetObject("ButtonM.TabIndex"), Integer)
        Me.ButtonM.Text = resources.GetString("ButtonM.Text")
        Me.ButtonM.TextAlign = CType(resources.GetObject("ButtonM.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonM.Visible = CType(resources.GetObject("ButtonM.Visible"), Boolean)
        '
        'ButtonAt
        '
        Me.ButtonAt.AccessibleDescription = resources.GetString("ButtonAt.AccessibleDescription")
        Me.ButtonAt.AccessibleName = resources.GetString("ButtonAt.AccessibleName")
        Me.ButtonAt.Anchor = CType(resources.GetObject("ButtonAt.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonAt.BackgroundImage = CType(resources.GetObject("ButtonAt.BackgroundImage"), System.Drawing.Image)
        Me.ButtonAt.Dock = CType(resources.GetObject("ButtonAt.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonAt.Enabled = CType(resources.GetObject("ButtonAt.Enabled"), Boolean)
        Me.ButtonAt.FlatStyle = CType(resources.GetObject("ButtonAt.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonAt.Font = CType(resources.GetObject("ButtonAt.Font"), System.Drawing.Font)
        Me.ButtonAt.ForeColor = System.Drawing.Color.Black
        Me.ButtonAt.Image = CType(resources.GetObject("ButtonAt.Image"), System.Drawing.Image)
        Me.ButtonAt.ImageAlign = CType(resources.GetObject("ButtonAt.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonAt.ImageIndex = CType(resources.GetObject("ButtonAt.ImageIndex"), Integer)
        Me.ButtonAt.ImeMode = CType(resources.GetObject("ButtonAt.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonAt.Location = CType(resources.GetObject("ButtonAt.Location"), System.Drawing.Point)
        Me.ButtonAt.Name = "ButtonAt"
        Me.ButtonAt.RightToLeft = CType(resources.GetObject("ButtonAt.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonAt.Size = CType(resources.GetObject("ButtonAt.Size"), System.Drawing.Size)
        Me.ButtonAt.TabIndex = CType(resources.GetObject("ButtonAt.TabIndex"), Integer)
        Me.ButtonAt.Text = resources.GetString("ButtonAt.Text")
        Me.ButtonAt.TextAlign = CType(resources.GetObject("ButtonAt.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonAt.Visible = CType(resources.GetObject("ButtonAt.Visible"), Boolean)
        '
        'ButtonFullStop
        '
        Me.ButtonFullStop.AccessibleDescription = resources.GetString("ButtonFullStop.AccessibleDescription")
        Me.ButtonFullStop.AccessibleName = resources.GetString("ButtonFullStop.AccessibleName")
        Me.ButtonFullStop.Anchor = CType(resources.GetObject("ButtonFullStop.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonFullStop.BackgroundImage = CType(resources.GetObject("ButtonFullStop.BackgroundImage"), System.Drawing.Image)
        Me.ButtonFullStop.Dock = CType(resources.GetObject("ButtonFullStop.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonFullStop.Enabled = CType(resources.GetObject("ButtonFullStop.Enabled"), Boolean)
        Me.ButtonFullStop.FlatStyle = CType(resources.GetObject("ButtonFullStop.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonFullStop.Font = CType(resources.GetObject("ButtonFullStop.Font"), System.Drawing.Font)
        Me.ButtonFullStop.ForeColor = System.Drawing.Color.Black
        Me.ButtonFullStop.Image = CType(resources.GetObject("ButtonFullStop.Image"), System.Drawing.Image)
        Me.ButtonFullStop.ImageAlign = CType(resources.GetObject("ButtonFullStop.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonFullStop.ImageIndex = CType(resources.GetObject("ButtonFullStop.ImageIndex"), Integer)
        Me.ButtonFullStop.ImeMode = CType(resources.GetObject("ButtonFullStop.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonFullStop.Location = CType(resources.GetObject("ButtonFullStop.Location"), System.Drawing.Point)
        Me.ButtonFullStop.Name = "ButtonFullStop"
        Me.ButtonFullStop.RightToLeft = CType(resources.GetObject("ButtonFullStop.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonFullStop.Size = CType(resources.GetObject("ButtonFullStop.Size"), System.Drawing.Size)
        Me.ButtonFullStop.TabIndex = CType(resources.GetObject("ButtonFullStop.TabIndex"), Integer)
        Me.ButtonFullStop.Text = resources.GetString("ButtonFullStop.Text")
        Me.ButtonFullStop.TextAlign = CType(resources.GetObject("ButtonFullStop.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonFullStop.Visible = CType(resources.GetObject("ButtonFullStop.Visible"), Boolean)
        '
        'ButtonHyphen
        '
        Me.ButtonHyphen.AccessibleDescription = resources.GetString("ButtonHyphen.AccessibleDescription")
        Me.ButtonHyphen.AccessibleName = resources.GetString("ButtonHyphen.AccessibleName")
        Me.ButtonHyphen.Anchor = CType(resources.GetObject("ButtonHyphen.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonHyphen.BackgroundImage = CType(resources.GetObject("ButtonHyphen.BackgroundImage"), System.Drawing.Image)
        Me.ButtonHyphen.Dock = CType(resources.GetObject("ButtonHyphen.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonHyphen.Enabled = CType(resources.GetObject("ButtonHyphen.Enabled"), Boolean)
        Me.ButtonHyphen.FlatStyle = CType(resources.GetObject("ButtonHyphen.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonHyphen.Font = CType(resources.GetObject("ButtonHyphen.Font"), System.Drawing.Font)
        Me.ButtonHyphen.ForeColor = System.Drawing.Color.Black
        Me.ButtonHyphen.Image = CType(resources.GetObject("ButtonHyphen.Image"), System.Drawing.Image)
        Me.ButtonHyphen.ImageAlign = CType(resources.GetObject("ButtonHyphen.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonHyphen.ImageIndex = CType(resources.GetObject("ButtonHyphen.ImageIndex"), Integer)
        Me.ButtonHyphen.ImeMode = CType(resources.GetObject("ButtonHyphen.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonHyphen.Location = CType(resources.GetObject("ButtonHyphen.Location"), System.Drawing.Point)
        Me.ButtonHyphen.Name = "ButtonHyphen"
        Me.ButtonHyphen.RightToLeft = CType(resources.GetObject("ButtonHyphen.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonHyphen.Size = CType(resources.GetObject("ButtonHyphen.Size"), System.Drawing.Size)
        Me.ButtonHyphen.TabIndex = CType(resources.GetObject("ButtonHyphen.TabIndex"), Integer)
        Me.ButtonHyphen.Text = resources.GetString("ButtonHyphen.Text")
        Me.ButtonHyphen.TextAlign = CType(resources.GetObject("ButtonHyphen.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonHyphen.Visible = CType(resources.GetObject("ButtonHyphen.Visible"), Boolean)
        '
        'ButtonUnderScore
        '
        Me.ButtonUnderScore.AccessibleDescription = resources.GetString("ButtonUnderScore.AccessibleDescription")
        Me.ButtonUnderScore.AccessibleName = resources.GetString("ButtonUnderScore.AccessibleName")
        Me.ButtonUnderScore.Anchor = CType(resources.GetObject("ButtonUnderScore.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonUnderScore.BackgroundImage = CType(resources.GetObject("ButtonUnderScore.BackgroundImage"), System.Drawing.Image)
        Me.ButtonUnderScore.Dock = CType(resources.GetObject("ButtonUnderScore.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonUnderScore.Enabled = CType(resources.GetObject("ButtonUnderScore.Enabled"), Boolean)
        Me.ButtonUnderScore.FlatStyle = CType(resources.GetObject("ButtonUnderScore.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonUnderScore.Font = CType(resources.GetObject("ButtonUnderScore.Font"), System.Drawing.Font)
        Me.ButtonUnderScore.ForeColor = System.Drawing.Color.Black
        Me.ButtonUnderScore.Image = CType(resources.GetObject("ButtonUnderScore.Image"), System.Drawing.Image)
        Me.ButtonUnderScore.ImageAlign = CType(resources.GetObject("ButtonUnderScore.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonUnderScore.ImageIndex = CType(resources.GetObject("ButtonUnderScore.ImageIndex"), Integer)
        Me.ButtonUnderScore.ImeMode = CType(resources.GetObject("ButtonUnderScore.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonUnderScore.Location = CType(resources.GetObject("ButtonUnderScore.Location"), System.Drawing.Point)
        Me.ButtonUnderScore.Name = "ButtonUnderScore"
        Me.ButtonUnderScore.RightToLeft = CType(resources.GetObject("ButtonUnderScore.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonUnderScore.Size = CType(resources.GetObject("ButtonUnderScore.Size"), System.Drawing.Size)
        Me.ButtonUnderScore.TabIndex = CType(resources.GetObject("ButtonUnderScore.TabIndex"), Integer)
        Me.ButtonUnderScore.Text = resources.GetString("ButtonUnderScore.Text")
        Me.ButtonUnderScore.TextAlign = CType(resources.GetObject("ButtonUnderScore.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonUnderScore.Visible = CType(resources.GetObject("ButtonUnderScore.Visible"), Boolean)
        '
        'ButtonSpace
        '
        Me.ButtonSpace.AccessibleDescription = resources.GetString("ButtonSpace.AccessibleDescription")
        Me.ButtonSpace.AccessibleName = resources.GetString("ButtonSpace.AccessibleName")
        Me.ButtonSpace.Anchor = CType(resources.GetObject("ButtonSpace.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonSpace.BackgroundImage = CType(resources.GetObject("ButtonSpace.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSpace.Dock = CType(resources.GetObject("ButtonSpace.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonSpace.Enabled = CType(resources.GetObject("ButtonSpace.Enabled"), Boolean)
        Me.ButtonSpace.FlatStyle = CType(resources.GetObject("ButtonSpace.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonSpace.Font = CType(resources.GetObject("ButtonSpace.Font"), System.Drawing.Font)
        Me.ButtonSpace.ForeColor = System.Drawing.Color.Black
        Me.ButtonSpace.Image = CType(resources.GetObject("ButtonSpace.Image"), System.Drawing.Image)
        Me.ButtonSpace.ImageAlign = CType(resources.GetObject("ButtonSpace.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonSpace.ImageIndex = CType(resources.GetObject("ButtonSpace.ImageIndex"), Integer)
        Me.ButtonSpace.ImeMode = CType(resources.GetObject("ButtonSpace.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonSpace.Location = CType(resources.GetObject("ButtonSpace.Location"), System.Drawing.Point)
        Me.ButtonSpace.Name = "ButtonSpace"
        Me.ButtonSpace.RightToLeft = CType(resources.GetObject("ButtonSpace.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonSpace.Size = CType(resources.GetObject("ButtonSpace.Size"), System.Drawing.Size)
        Me.ButtonSpace.TabIndex = CType(resources.GetObject("ButtonSpace.TabIndex"), Integer)
        Me.ButtonSpace.Text = resources.GetString("ButtonSpace.Text")
        Me.ButtonSpace.TextAlign = CType(resources.GetObject("ButtonSpace.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonSpace.Visible = CType(resources.GetObject("ButtonSpace.Visible"), Boolean)
        '
        'TextBoxSurname
        '
        Me.TextBoxSurname.AccessibleDescription = resources.GetString("TextBoxSurname.AccessibleDescription")
        Me.TextBoxSurname.AccessibleName = resources.GetString("TextBoxSurname.AccessibleName")
        Me.TextBoxSurname.Anchor = CType(resources.GetObject("TextBoxSurname.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSurname.AutoSize = CType(resources.GetObject("TextBoxSurname.AutoSize"), Boolean)
        Me.TextBoxSurname.BackgroundImage = CType(resources.GetObject("TextBoxSurname.BackgroundImage"), System.Drawing.Image)
        Me.TextBoxSurname.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBoxSurname.Dock = CType(resources.GetObject("TextBoxSurname.Dock"), System.Windows.Forms.DockStyle)
        Me.TextBoxSurname.Enabled = CType(resources.GetObject("TextBoxSurname.Enabled"), Boolean)
        Me.TextBoxSurname.Font = CType(resources.GetObject("TextBoxSurname.Font"), System.Drawing.Font)
        Me.TextBoxSurname.ForeColor = System.Drawing.Color.Black
        Me.TextBoxSurname.ImeMode = CType(resources.GetObject("TextBoxSurname.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TextBoxSurname.Location = CType(resources.GetObject("TextBoxSurname.Location"), System.Drawing.Point)
        Me.TextBoxSurname.MaxLength = CType(resources.GetObject("TextBoxSurname.MaxLength"), Integer)
        Me.TextBoxSurname.Multiline = CType(resources.GetObject("TextBoxSurname.Multiline"), Boolean)
        Me.TextBoxSurname.Name = "TextBoxSurname"
        Me.TextBoxSurname.PasswordChar = CType(resources.GetObject("TextBoxSurname.PasswordChar"), Char)
        Me.TextBoxSurname.RightToLeft = CType(resources.GetObject("TextBoxSurname.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TextBoxSurname.ScrollBars = CType(resources.GetObject("TextBoxSurname.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TextBoxSurname.Size = CType(resources.GetObject("TextBoxSurname.Size"), System.Drawing.Size)
        Me.TextBoxSurname.TabIndex = CType(resources.GetObject("TextBoxSurname.TabIndex"), Integer)
        Me.TextBoxSurname.Text = resources.GetString("TextBoxSurname.Text")
        Me.TextBoxSurname.TextAlign = CType(resources.GetObject("TextBoxSurname.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.TextBoxSurname.Visible = CType(resources.GetObject("TextBoxSurname.Visible"), Boolean)
        Me.TextBoxSurname.WordWrap = CType(resources.GetObject("TextBoxSurname.WordWrap"), Boolean)
        '
        'LabelLastName
        '
        Me.LabelLastName.AccessibleDescription = resources.GetString("LabelLastName.AccessibleDescription")
        Me.LabelLastName.AccessibleName = resources.GetString("LabelLastName.AccessibleName")
        Me.LabelLastName.Anchor = CType(resources.GetObject("LabelLastName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelLastName.AutoSize = CType(resources.GetObject("LabelLastName.AutoSize"), Boolean)
        Me.LabelLastName.Dock = CType(resources.GetObject("LabelLastName.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelLastName.Enabled = CType(resources.GetObject("LabelLastName.Enabled"), Boolean)
        Me.LabelLastName.Font = CType(resources.GetObject("LabelLastName.Font"), System.Drawing.Font)
        Me.LabelLastName.ForeColor = System.Drawing.Color.Black
        Me.LabelLastName.Image = CType(resources.GetObject("LabelLastName.Image"), System.Drawing.Image)
        Me.LabelLastName.ImageAlign = CType(resources.GetObject("LabelLastName.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelLastName.ImageIndex = CType(resources.GetObject("LabelLastName.ImageIndex"), Integer)
        Me.LabelLastName.ImeMode = CType(resources.GetObject("LabelLastName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelLastName.Location = CType(resources.GetObject("LabelLastName.Location"), System.Drawing.Point)
        Me.LabelLastName.Name = "LabelLastName"
        Me.LabelLastName.RightToLeft = CType(resources.GetObject("LabelLastName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelLastName.Size = CType(resources.GetObject("LabelLastName.Size"), System.Drawing.Size)
        Me.LabelLastName.TabIndex = CType(resources.GetObject("LabelLastName.TabIndex"), Integer)
        Me.LabelLastName.Text = resources.GetString("LabelLastName.Text")
        Me.LabelLastName.TextAlign = CType(resources.GetObject("LabelLastName.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelLastName.Visible = CType(resources.GetObject("LabelLastName.Visible"), Boolean)
        '
        'ButtonBackSpace
        '
        Me.ButtonBackSpace.AccessibleDescription = resources.GetString("ButtonBackSpace.AccessibleDescription")
        Me.ButtonBackSpace.AccessibleName = resources.GetString("ButtonBackSpace.AccessibleName")
        Me.ButtonBackSpace.Anchor = CType(resources.GetObject("ButtonBackSpace.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonBackSpace.BackgroundImage = CType(resources.GetObject("ButtonBackSpace.BackgroundImage"), System.Drawing.Image)
        Me.ButtonBackSpace.Dock = CType(resources.GetObject("ButtonBackSpace.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonBackSpace.Enabled = CType(resources.GetObject("ButtonBackSpace.Enabled"), Boolean)
        Me.ButtonBackSpace.FlatStyle = CType(resources.GetObject("ButtonBackSpace.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonBackSpace.Font = CType(resources.GetObject("ButtonBackSpace.Font"), System.Drawing.Font)
        Me.ButtonBackSpace.ForeColor = System.Drawing.Color.Black
        Me.ButtonBackSpace.Image = CType(resources.GetObject("ButtonBackSpace.Image"), System.Drawing.Image)
        Me.ButtonBackSpace.ImageAlign = CType(resources.GetObject("ButtonBackSpace.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonBackSpace.ImageIndex = CType(resources.GetObject("ButtonBackSpace.ImageIndex"), Integer)
        Me.ButtonBackSpace.ImeMode = CType(resources.GetObject("ButtonBackSpace.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonBackSpace.Location = CType(resources.GetObject("ButtonBackSpace.Location"), System.Drawing.Point)
        Me.ButtonBackSpace.Name = "ButtonBackSpace"
        Me.ButtonBackSpace.RightToLeft = CType(resources.GetObject("ButtonBackSpace.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonBackSpace.Size = CType(resources.GetObject("ButtonBackSpace.Size"), System.Drawing.Size)
        Me.ButtonBackSpace.TabIndex = CType(resources.GetObject("ButtonBackSpace.TabIndex"), Integer)
        Me.ButtonBackSpace.Text = resources.GetString("ButtonBackSpace.Text")
        Me.ButtonBackSpace.TextAlign = CType(resources.GetObject("ButtonBackSpace.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonBackSpace.Visible = CType(resources.GetObject("ButtonBackSpace.Visible"), Boolean)
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = resources.GetString("Button1.AccessibleDescription")
        Me.Button1.AccessibleName = resources.GetString("Button1.AccessibleName")
        Me.Button1.Anchor = CType(resources.GetObject("Button1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackgroundImage = CType(resources.GetObject("Button1.BackgroundImage"), System.Drawing.Image)
        Me.Button1.Dock = CType(resources.GetObject("Button1.Dock"), System.Windows.Forms.DockStyle)
        Me.Button1.Enabled = CType(resources.GetObject("Button1.Enabled"), Boolean)
        Me.Button1.FlatStyle = CType(resources.GetObject("Button1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button1.Font = CType(resources.GetObject("Button1.Font"), System.Drawing.Font)
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = CType(resources.GetObject("Button1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button1.ImageIndex = CType(resources.GetObject("Button1.ImageIndex"), Integer)
        Me.Button1.ImeMode = CType(resources.GetObject("Button1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button1.Location = CType(resources.GetObject("Button1.Location"), System.Drawing.Point)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = CType(resources.GetObject("Button1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button1.Size = CType(resources.GetObject("Button1.Size"), System.Drawing.Size)
        Me.Button1.TabIndex = CType(resources.GetObject("Button1.TabIndex"), Integer)
        Me.Button1.Text = resources.GetString("Button1.Text")
        Me.Button1.TextAlign = CType(resources.GetObject("Button1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button1.Visible = CType(resources.GetObject("Button1.Visible"), Boolean)
        '
        'Button2
        '
        Me.Button2.AccessibleDescription = resources.GetString("Button2.AccessibleDescription")
        Me.Button2.AccessibleName = resources.GetString("Button2.AccessibleName")
        Me.Button2.Anchor = CType(resources.GetObject("Button2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackgroundImage = CType(resources.GetObject("Button2.BackgroundImage"), System.Drawing.Image)
        Me.Button2.Dock = CType(resources.GetObject("Button2.Dock"), System.Windows.Forms.DockStyle)
        Me.Button2.Enabled = CType(resources.GetObject("Button2.Enabled"), Boolean)
        Me.Button2.FlatStyle = CType(resources.GetObject("Button2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button2.Font = CType(resources.GetObject("Button2.Font"), System.Drawing.Font)
        Me.Button2.ForeColor = System.Drawing.Color.Black
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = CType(resources.GetObject("Button2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button2.ImageIndex = CType(resources.GetObject("Button2.ImageIndex"), Integer)
        Me.Button2.ImeMode = CType(resources.GetObject("Button2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button2.Location = CType(resources.GetObject("Button2.Location"), System.Drawing.Point)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = CType(resources.GetObject("Button2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button2.Size = CType(resources.GetObject("Button2.Size"), System.Drawing.Size)
        Me.Button2.TabIndex = CType(resources.GetObject("Button2.TabIndex"), Integer)
        Me.Button2.Text = resources.GetString("Button2.Text")
        Me.Button2.TextAlign = CType(resources.GetObject("Button2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button2.Visible = CType(resources.GetObject("Button2.Visible"), Boolean)
        '
        'Button3
        '
        Me.Button3.AccessibleDescription = resources.GetString("Button3.AccessibleDescription")
        Me.Button3.AccessibleName = resources.GetString("Button3.AccessibleName")
        Me.Button3.Anchor = CType(resources.GetObject("Button3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackgroundImage = CType(resources.GetObject("Button3.BackgroundImage"), System.Drawing.Image)
        Me.Button3.Dock = CType(resources.GetObject("Button3.Dock"), System.Windows.Forms.DockStyle)
        Me.Button3.Enabled = CType(resources.GetObject("Button3.Enabled"), Boolean)
        Me.Button3.FlatStyle = CType(resources.GetObject("Button3.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button3.Font = CType(resources.GetObject("Button3.Font"), System.Drawing.Font)
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = CType(resources.GetObject("Button3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button3.ImageIndex = CType(resources.GetObject("Button3.ImageIndex"), Integer)
        Me.Button3.ImeMode = CType(resources.GetObject("Button3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button3.Location = CType(resources.GetObject("Button3.Location"), System.Drawing.Point)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = CType(resources.GetObject("Button3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button3.Size = CType(resources.GetObject("Button3.Size"), System.Drawing.Size)
        Me.Button3.TabIndex = CType(resources.GetObject("Button3.TabIndex"), Integer)
        Me.Button3.Text = resources.GetString("Button3.Text")
        Me.Button3.TextAlign = CType(resources.GetObject("Button3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button3.Visible = CType(resources.GetObject("Button3.Visible"), Boolean)
        '
        'Button4
        '
        Me.Button4.AccessibleDescription = resources.GetString("Button4.AccessibleDescription")
        Me.Button4.AccessibleName = resources.GetString("Button4.AccessibleName")
        Me.Button4.Anchor = CType(resources.GetObject("Button4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button4.BackgroundImage = CType(resources.GetObject("Button4.BackgroundImage"), System.Drawing.Image)
        Me.Button4.Dock = CType(resources.GetObject("Button4.Dock"), System.Windows.Forms.DockStyle)
        Me.Button4.Enabled = CType(resources.GetObject("Button4.Enabled"), Boolean)
        Me.Button4.FlatStyle = CType(resources.GetObject("Button4.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button4.Font = CType(resources.GetObject("Button4.Font"), System.Drawing.Font)
        Me.Button4.ForeColor = System.Drawing.Color.Black
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = CType(resources.GetObject("Button4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button4.ImageIndex = CType(resources.GetObject("Button4.ImageIndex"), Integer)
        Me.Button4.ImeMode = CType(resources.GetObject("Button4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button4.Location = CType(resources.GetObject("Button4.Location"), System.Drawing.Point)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = CType(resources.GetObject("Button4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button4.Size = CType(resources.GetObject("Button4.Size"), System.Drawing.Size)
        Me.Button4.TabIndex = CType(resources.GetObject("Button4.TabIndex"), Integer)
        Me.Button4.Text = resources.GetString("Button4.Text")
        Me.Button4.TextAlign = CType(resources.GetObject("Button4.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button4.Visible = CType(resources.GetObject("Button4.Visible"), Boolean)
        '
        'Button5
        '
        Me.Button5.AccessibleDescription = resources.GetString("Button5.AccessibleDescription")
        Me.Button5.AccessibleName = resources.GetString("Button5.AccessibleName")
        Me.Button5.Anchor = CType(resources.GetObject("Button5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button5.BackgroundImage = CType(resources.GetObject("Button5.BackgroundImage"), System.Drawing.Image)
        Me.Button5.Dock = CType(resources.GetObject("Button5.Dock"), System.Windows.Forms.DockStyle)
        Me.Button5.Enabled = CType(resources.GetObject("Button5.Enabled"), Boolean)
        Me.Button5.FlatStyle = CType(resources.GetObject("Button5.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button5.Font = CType(resources.GetObject("Button5.Font"), System.Drawing.Font)
        Me.Button5.ForeColor = System.Drawing.Color.Black
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = CType(resources.GetObject("Button5.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button5.ImageIndex = CType(resources.GetObject("Button5.ImageIndex"), Integer)
        Me.Button5.ImeMode = CType(resources.GetObject("Button5.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button5.Location = CType(resources.GetObject("Button5.Location"), System.Drawing.Point)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = CType(resources.GetObject("Button5.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button5.Size = CType(resources.GetObject("Button5.Size"), System.Drawing.Size)
        Me.Button5.TabIndex = CType(resources.GetObject("Button5.TabIndex"), Integer)
        Me.Button5.Text = resources.GetString("Button5.Text")
        Me.Button5.TextAlign = CType(resources.GetObject("Button5.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button5.Visible = CType(resources.GetObject("Button5.Visible"), Boolean)
        '
        'Button6
        '
        Me.Button6.AccessibleDescription = resources.GetString("Button6.AccessibleDescription")
        Me.Button6.AccessibleName = resources.GetString("Button6.AccessibleName")
        Me.Button6.Anchor = CType(resources.GetObject("Button6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button6.BackgroundImage = CType(resources.GetObject("Button6.BackgroundImage"), System.Drawing.Image)
        Me.Button6.Dock = CType(resources.GetObject("Button6.Dock"), System.Windows.Forms.DockStyle)
        Me.Button6.Enabled = CType(resources.GetObject("Button6.Enabled"), Boolean)
        Me.Button6.FlatStyle = CType(resources.GetObject("Button6.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button6.Font = CType(resources.GetObject("Button6.Font"), System.Drawing.Font)
        Me.Button6.ForeColor = System.Drawing.Color.Black
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = CType(resources.GetObject("Button6.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button6.ImageIndex = CType(resources.GetObject("Button6.ImageIndex"), Integer)
        Me.Button6.ImeMode = CType(resources.GetObject("Button6.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button6.Location = CType(resources.GetObject("Button6.Location"), System.Drawing.Point)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = CType(resources.GetObject("Button6.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button6.Size = CType(resources.GetObject("Button6.Size"), System.Drawing.Size)
        Me.Button6.TabIndex = CType(resources.GetObject("Button6.TabIndex"), Integer)
        Me.Button6.Text = resources.GetString("Button6.Text")
        Me.Button6.TextAlign = CType(resources.GetObject("Button6.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button6.Visible = CType(resources.GetObject("Button6.Visible"), Boolean)
        '
        'Button7
        '
        Me.Button7.AccessibleDescription = resources.GetString("Button7.AccessibleDescription")
        Me.Button7.AccessibleName = resources.GetString("Button7.AccessibleName")
        Me.Button7.Anchor = CType(resources.GetObject("Button7.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button7.BackgroundImage = CType(resources.GetObject("Button7.BackgroundImage"), System.Drawing.Image)
        Me.Button7.Dock = CType(resources.GetObject("Button7.Dock"), System.Windows.Forms.DockStyle)
        Me.Button7.Enabled = CType(resources.GetObject("Button7.Enabled"), Boolean)
        Me.Button7.FlatStyle = CType(resources.GetObject("Button7.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button7.Font = CType(resources.GetObject("Button7.Font"), System.Drawing.Font)
        Me.Button7.ForeColor = System.Drawing.Color.Black
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageAlign = CType(resources.GetObject("Button7.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button7.ImageIndex = CType(resources.GetObject("Button7.ImageIndex"), Integer)
        Me.Button7.ImeMode = CType(resources.GetObject("Button7.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button7.Location = CType(resources.GetObject("Button7.Location"), System.Drawing.Point)
        Me.Button7.Name = "Button7"
        Me.Button7.RightToLeft = CType(resources.GetObject("Button7.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button7.Size = CType(resources.GetObject("Button7.Size"), System.Drawing.Size)
        Me.Button7.TabIndex = CType(resources.GetObject("Button7.TabIndex"), Integer)
        Me.Button7.Text = resources.GetString("Button7.Text")
        Me.Button7.TextAlign = CType(resources.GetObject("Button7.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button7.Visible = CType(resources.GetObject("Button7.Visible"), Boolean)
        '
        'Button8
        '
        Me.Button8.AccessibleDescription = resources.GetString("Button8.AccessibleDescription")
        Me.Button8.AccessibleName = resources.GetString("Button8.AccessibleName")
        Me.Button8.Anchor = CType(resources.GetObject("Button8.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button8.BackgroundImage = CType(resources.GetObject("Button8.BackgroundImage"), System.Drawing.Image)
        Me.Button8.Dock = CType(resources.GetObject("Button8.Dock"), System.Windows.Forms.DockStyle)
        Me.Button8.Enabled = CType(resources.GetObject("Button8.Enabled"), Boolean)
        Me.Button8.FlatStyle = CType(resources.GetObject("Button8.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button8.Font = CType(resources.GetObject("Button8.Font"), System.Drawing.Font)
        Me.Button8.ForeColor = System.Drawing.Color.Black
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = CType(resources.GetObject("Button8.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button8.ImageIndex = CType(resources.GetObject("Button8.ImageIndex"), Integer)
        Me.Button8.ImeMode = CType(resources.GetObject("Button8.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button8.Location = CType(resources.GetObject("Button8.Location"), System.Drawing.Point)
        Me.Button8.Name = "Button8"
        Me.Button8.RightToLeft = CType(resources.GetObject("Button8.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button8.Size = CType(resources.GetObject("Button8.Size"), System.Drawing.Size)
        Me.Button8.TabIndex = CType(resources.GetObject("Button8.TabIndex"), Integer)
        Me.Button8.Text = resources.GetString("Button8.Text")
        Me.Button8.TextAlign = CType(resources.GetObject("Button8.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button8.Visible = CType(resources.GetObject("Button8.Visible"), Boolean)
        '
        'Button9
        '
        Me.Button9.AccessibleDescription = resources.GetString("Button9.AccessibleDescription")
        Me.Button9.AccessibleName = resources.GetString("Button9.AccessibleName")
        Me.Button9.Anchor = CType(resources.GetObject("Button9.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button9.BackgroundImage = CType(resources.GetObject("Button9.BackgroundImage"), System.Drawing.Image)
        Me.Button9.Dock = CType(resources.GetObject("Button9.Dock"), System.Windows.Forms.DockStyle)
        Me.Button9.Enabled = CType(resources.GetObject("Button9.Enabled"), Boolean)
        Me.Button9.FlatStyle = CType(resources.GetObject("Button9.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button9.Font = CType(resources.GetObject("Button9.Font"), System.Drawing.Font)
        Me.Button9.ForeColor = System.Drawing.Color.Black
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageAlign = CType(resources.GetObject("Button9.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button9.ImageIndex = CType(resources.GetObject("Button9.ImageIndex"), Integer)
        Me.Button9.ImeMode = CType(resources.GetObject("Button9.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button9.Location = CType(resources.GetObject("Button9.Location"), System.Drawing.Point)
        Me.Button9.Name = "Button9"
        Me.Button9.RightToLeft = CType(resources.GetObject("Button9.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button9.Size = CType(resources.GetObject("Button9.Size"), System.Drawing.Size)
        Me.Button9.TabIndex = CType(resources.GetObject("Button9.TabIndex"), Integer)
        Me.Button9.Text = resources.GetString("Button9.Text")
        Me.Button9.TextAlign = CType(resources.GetObject("Button9.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button9.Visible = CType(resources.GetObject("Button9.Visible"), Boolean)
        '
        'Button0
        '
        Me.Button0.AccessibleDescription = resources.GetString("Button0.AccessibleDescription")
        Me.Button0.AccessibleName = resources.GetString("Button0.AccessibleName")
        Me.Button0.Anchor = CType(resources.GetObject("Button0.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button0.BackgroundImage = CType(resources.GetObject("Button0.BackgroundImage"), System.Drawing.Image)
        Me.Button0.Dock = CType(resources.GetObject("Button0.Dock"), System.Windows.Forms.DockStyle)
        Me.Button0.Enabled = CType(resources.GetObject("Button0.Enabled"), Boolean)
        Me.Button0.FlatStyle = CType(resources.GetObject("Button0.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button0.Font = CType(resources.GetObject("Button0.Font"), System.Drawing.Font)
        Me.Button0.ForeColor = System.Drawing.Color.Black
        Me.Button0.Image = CType(resources.GetObject("Button0.Image"), System.Drawing.Image)
        Me.Button0.ImageAlign = CType(resources.GetObject("Button0.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button0.ImageIndex = CType(resources.GetObject("Button0.ImageIndex"), Integer)
        Me.Button0.ImeMode = CType(resources.GetObject("Button0.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button0.Location = CType(resources.GetObject("Button0.Location"), System.Drawing.Point)
        Me.Button0.Name = "Button0"
        Me.Button0.RightToLeft = CType(resources.GetObject("Button0.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button0.Size = CType(resources.GetObject("Button0.Size"), System.Drawing.Size)
        Me.Button0.TabIndex = CType(resources.GetObject("Button0.TabIndex"), Integer)
        Me.Button0.Text = resources.GetString("Button0.Text")
        Me.Button0.TextAlign = CType(resources.GetObject("Button0.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button0.Visible = CType(resources.GetObject("Button0.Visible"), Boolean)
        '
        'LabelFirstName
        '
        Me.LabelFirstName.AccessibleDescription = resources.GetString("LabelFirstName.AccessibleDescription")
        Me.LabelFirstName.AccessibleName = resources.GetString("LabelFirstName.AccessibleName")
        Me.LabelFirstName.Anchor = CType(resources.GetObject("LabelFirstName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelFirstName.AutoSize = CType(resources.GetObject("LabelFirstName.AutoSize"), Boolean)
        Me.LabelFirstName.Dock = CType(resources.GetObject("LabelFirstName.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelFirstName.Enabled = CType(resources.GetObject("LabelFirstName.Enabled"), Boolean)
        Me.LabelFirstName.Font = CType(resources.GetObject("LabelFirstName.Font"), System.Drawing.Font)
        Me.LabelFirstName.ForeColor = System.Drawing.Color.Black
        Me.LabelFirstName.Image = CType(resources.GetObject("LabelFirstName.Image"), System.Drawing.Image)
        Me.LabelFirstName.ImageAlign = CType(resources.GetObject("LabelFirstName.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelFirstName.ImageIndex = CType(resources.GetObject("LabelFirstName.ImageIndex"), Integer)
        Me.LabelFirstName.ImeMode = CType(resources.GetObject("LabelFirstName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelFirstName.Location = CType(resources.GetObject("LabelFirstName.Location"), System.Drawing.Point)
        Me.LabelFirstName.Name = "LabelFirstName"
        Me.LabelFirstName.RightToLeft = CType(resources.GetObject("LabelFirstName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelFirstName.Size = CType(resources.GetObject("LabelFirstName.Size"), System.Drawing.Size)
        Me.LabelFirstName.TabIndex = CType(resources.GetObject("LabelFirstName.TabIndex"), Integer)
        Me.LabelFirstName.Text = resources.GetString("LabelFirstName.Text")
        Me.LabelFirstName.TextAlign = CType(resources.GetObject("LabelFirstName.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelFirstName.Visible = CType(resources.GetObject("LabelFirstName.Visible"), Boolean)
        '
        'TextBoxFirstName
        '
        Me.TextBoxFirstName.AccessibleDescription = resources.GetString("TextBoxFirstName.AccessibleDescription")
        Me.TextBoxFirstName.AccessibleName = resources.GetString("TextBoxFirstName.AccessibleName")
        Me.TextBoxFirstName.Anchor = CType(resources.GetObject("TextBoxFirstName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFirstName.AutoSize = CType(resources.GetObject("TextBoxFirstName.AutoSize"), Boolean)
        Me.TextBoxFirstName.BackgroundImage = CType(resources.GetObject("TextBoxFirstName.BackgroundImage"), System.Drawing.Image)
        Me.TextBoxFirstName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBoxFirstName.Dock = CType(resources.GetObject("TextBoxFirstName.Dock"), System.Windows.Forms.DockStyle)
        Me.TextBoxFirstName.Enabled = CType(resources.GetObject("TextBoxFirstName.Enabled"), Boolean)
        Me.TextBoxFirstName.Font = CType(resources.GetObject("TextBoxFirstName.Font"), System.Drawing.Font)
        Me.TextBoxFirstName.ForeColor = System.Drawing.Color.Black
        Me.TextBoxFirstName.ImeMode = CType(resources.GetObject("TextBoxFirstName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TextBoxFirstName.Location = CType(resources.GetObject("TextBoxFirstName.Location"), System.Drawing.Point)
        Me.TextBoxFirstName.MaxLength = CType(resources.GetObject("TextBoxFirstName.MaxLength"), Integer)
        Me.TextBoxFirstName.Multiline = CType(resources.GetObject("TextBoxFirstName.Multiline"), Boolean)
        Me.TextBoxFirstName.Name = "TextBoxFirstName"
        Me.TextBoxFirstName.PasswordChar = CType(resources.GetObject("TextBoxFirstName.PasswordChar"), Char)
        Me.TextBoxFirstName.RightToLeft = CType(resources.GetObject("TextBoxFirstName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TextBoxFirstName.ScrollBars = CType(resources.GetObject("TextBoxFirstName.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TextBoxFirstName.Size = CType(resources.GetObject("TextBoxFirstName.Size"), System.Drawing.Size)
        Me.TextBoxFirstName.TabIndex = CType(resources.GetObject("TextBoxFirstName.TabIndex"), Integer)
        Me.TextBoxFirstName.Text = resources.GetString("TextBoxFirstName.Text")
        Me.TextBoxFirstName.TextAlign = CType(resources.GetObject("TextBoxFirstName.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.TextBoxFirstName.Visible = CType(resources.GetObject("TextBoxFirstName.Visible"), Boolean)
        Me.TextBoxFirstName.WordWrap = CType(resources.GetObject("TextBoxFirstName.WordWrap"), Boolean)
        '
        'LabelIDCode
        '
        Me.LabelIDCode.AccessibleDescription = resources.GetString("LabelIDCode.AccessibleDescription")
        Me.LabelIDCode.AccessibleName = resources.GetString("LabelIDCode.AccessibleName")
        Me.LabelIDCode.Anchor = CType(resources.GetObject("LabelIDCode.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelIDCode.AutoSize = CType(resources.GetObject("LabelIDCode.AutoSize"), Boolean)
        Me.LabelIDCode.Dock = CType(resources.GetObject("LabelIDCode.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelIDCode.Enabled = CType(resources.GetObject("LabelIDCode.Enabled"), Boolean)
        Me.LabelIDCode.Font = CType(resources.GetObject("LabelIDCode.Font"), System.Drawing.Font)
        Me.LabelIDCode.ForeColor = System.Drawing.Color.Black
        Me.LabelIDCode.Image = CType(resources.GetObject("LabelIDCode.Image"), System.Drawing.Image)
        Me.LabelIDCode.ImageAlign = CType(resources.GetObject("LabelIDCode.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelIDCode.ImageIndex = CType(resources.GetObject("LabelIDCode.ImageIndex"), Integer)
        Me.LabelIDCode.ImeMode = CType(resources.GetObject("LabelIDCode.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelIDCode.Location = CType(resources.GetObject("LabelIDCode.Location"), System.Drawing.Point)
        Me.LabelIDCode.Name = "LabelIDCode"
        Me.LabelIDCode.RightToLeft = CType(resources.GetObject("LabelIDCode.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelIDCode.Size = CType(resources.GetObject("LabelIDCode.Size"), System.Drawing.Size)
        Me.LabelIDCode.TabIndex = CType(resources.GetObject("LabelIDCode.TabIndex"), Integer)
        Me.LabelIDCode.Text = resources.GetString("LabelIDCode.Text")
        Me.LabelIDCode.TextAlign = CType(resources.GetObject("LabelIDCode.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelIDCode.Visible = CType(resources.GetObject("LabelIDCode.Visible"), Boolean)
        '
        'TextBoxIDCode
        '
        Me.TextBoxIDCode.AccessibleDescription = resources.GetString("TextBoxIDCode.AccessibleDescription")
        Me.TextBoxIDCode.AccessibleName = resources.GetString("TextBoxIDCode.AccessibleName")
        Me.TextBoxIDCode.Anchor = CType(resources.GetObject("TextBoxIDCode.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TextBoxIDCode.AutoSize = CType(resources.GetObject("TextBoxIDCode.AutoSize"), Boolean)
        Me.TextBoxIDCode.BackgroundImage = CType(resources.GetObject("TextBoxIDCode.BackgroundImage"), System.Drawing.Image)
        Me.TextBoxIDCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBoxIDCode.Dock = CType(resources.GetObject("TextBoxIDCode.Dock"), System.Windows.Forms.DockStyle)
        Me.TextBoxIDCode.Enabled = CType(resources.GetObject("TextBoxIDCode.Enabled"), Boolean)
        Me.TextBoxIDCode.Font = CType(resources.GetObject("TextBoxIDCode.Font"), System.Drawing.Font)
        Me.TextBoxIDCode.ForeColor = System.Drawing.Color.Black
        Me.TextBoxIDCode.ImeMode = CType(resources.GetObject("TextBoxIDCode.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TextBoxIDCode.Location = CType(resources.GetObject("TextBoxIDCode.Location"), System.Drawing.Point)
        Me.TextBoxIDCode.MaxLength = CType(resources.GetObject("TextBoxIDCode.MaxLength"), Integer)
        Me.TextBoxIDCode.Multiline = CType(resources.GetObject("TextBoxIDCode.Multiline"), Boolean)
        Me.TextBoxIDCode.Name = "TextBoxIDCode"
        Me.TextBoxIDCode.PasswordChar = CType(resources.GetObject("TextBoxIDCode.PasswordChar"), Char)
        Me.TextBoxIDCode.RightToLeft = CType(resources.GetObject("TextBoxIDCode.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TextBoxIDCode.ScrollBars = CType(resources.GetObject("TextBoxIDCode.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TextBoxIDCode.Size = CType(resources.GetObject("TextBoxIDCode.Size"), System.Drawing.Size)
        Me.TextBoxIDCode.TabIndex = CType(resources.GetObject("TextBoxIDCode.TabIndex"), Integer)
        Me.TextBoxIDCode.Text = resources.GetString("TextBoxIDCode.Text")
        Me.TextBoxIDCode.TextAlign = CType(resources.GetObject("TextBoxIDCode.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.TextBoxIDCode.Visible = CType(resources.GetObject("TextBoxIDCode.Visible"), Boolean)
        Me.TextBoxIDCode.WordWrap = CType(resources.GetObject("TextBoxIDCode.WordWrap"), Boolean)
        '
        'ButtonAdd
        '
        Me.ButtonAdd.AccessibleDescription = resources.GetString("ButtonAdd.AccessibleDescription")
        Me.ButtonAdd.AccessibleName = resources.GetString("ButtonAdd.AccessibleName")
        Me.ButtonAdd.Anchor = CType(resources.GetObject("ButtonAdd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonAdd.BackgroundImage = CType(resources.GetObject("ButtonAdd.BackgroundImage"), System.Drawing.Image)
        Me.ButtonAdd.Dock = CType(resources.GetObject("ButtonAdd.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonAdd.Enabled = CType(resources.GetObject("ButtonAdd.Enabled"), Boolean)
        Me.ButtonAdd.FlatStyle = CType(resources.GetObject("ButtonAdd.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonAdd.Font = CType(resources.GetObject("ButtonAdd.Font"), System.Drawing.Font)
        Me.ButtonAdd.ForeColor = System.Drawing.Color.Black
        Me.ButtonAdd.Image = CType(resources.GetObject("ButtonAdd.Image"), System.Drawing.Image)
        Me.ButtonAdd.ImageAlign = CType(resources.GetObject("ButtonAdd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonAdd.ImageIndex = CType(resources.GetObject("ButtonAdd.ImageIndex"), Integer)
        Me.ButtonAdd.ImeMode = CType(resources.GetObject("ButtonAdd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonAdd.Location = CType(resources.GetObject("ButtonAdd.Location"), System.Drawing.Point)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.RightToLeft = CType(resources.GetObject("ButtonAdd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonAdd.Size = CType(resources.GetObject("ButtonAdd.Size"), System.Drawing.Size)
        Me.ButtonAdd.TabIndex = CType(resources.GetObject("ButtonAdd.TabIndex"), Integer)
        Me.ButtonAdd.Text = resources.GetString("ButtonAdd.Text")
        Me.ButtonAdd.TextAlign = CType(resources.GetObject("ButtonAdd.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonAdd.Visible = CType(resources.GetObject("ButtonAdd.Visible"), Boolean)
        '
        'ButtonKeyboardToggle
        '
        Me.ButtonKeyboardToggle.AccessibleDescription = resources.GetString("ButtonKeyboardToggle.AccessibleDescription")
        Me.ButtonKeyboardToggle.AccessibleName = resources.GetString("ButtonKeyboardToggle.AccessibleName")
        Me.ButtonKeyboardToggle.Anchor = CType(resources.GetObject("ButtonKeyboardToggle.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonKeyboardToggle.BackgroundImage = CType(resources.GetObject("ButtonKeyboardToggle.BackgroundImage"), System.Drawing.Image)
        Me.ButtonKeyboardToggle.Dock = CType(resources.GetObject("ButtonKeyboardToggle.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonKeyboardToggle.Enabled = CType(resources.GetObject("ButtonKeyboardToggle.Enabled"), Boolean)
        Me.ButtonKeyboardToggle.FlatStyle = CType(resources.GetObject("ButtonKeyboardToggle.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonKeyboardToggle.Font = CType(resources.GetObject("ButtonKeyboardToggle.Font"), System.Drawing.Font)
        Me.ButtonKeyboardToggle.ForeColor = System.Drawing.Color.Black
        Me.ButtonKeyboardToggle.Image = CType(resources.GetObject("ButtonKeyboardToggle.Image"), System.Drawing.Image)
        Me.ButtonKeyboardToggle.ImageAlign = CType(resources.GetObject("ButtonKeyboardToggle.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonKeyboardToggle.ImageIndex = CType(resources.GetObject("ButtonKeyboardToggle.ImageIndex"), Integer)
        Me.ButtonKeyboardToggle.ImeMode = CType(resources.GetObject("ButtonKeyboardToggle.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonKeyboardToggle.Location = CType(resources.GetObject("ButtonKeyboardToggle.Location"), System.Drawing.Point)
        Me.ButtonKeyboardToggle.Name = "ButtonKeyboardToggle"
        Me.ButtonKeyboardToggle.RightToLeft = CType(resources.GetObject("ButtonKeyboardToggle.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonKeyboardToggle.Size = CType(resources.GetObject("ButtonKeyboardToggle.Size"), System.Drawing.Size)
        Me.ButtonKeyboardToggle.TabIndex = CType(resources.GetObject("ButtonKeyboardToggle.TabIndex"), Integer)
        Me.ButtonKeyboardToggle.Text = resources.GetString("ButtonKeyboardToggle.Text")
        Me.ButtonKeyboardToggle.TextAlign = CType(resources.GetObject("ButtonKeyboardToggle.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonKeyboardToggle.Visible = CType(resources.GetObject("ButtonKeyboardToggle.Visible"), Boolean)
        '
        'ButtonExit
        '
        Me.ButtonExit.AccessibleDescription = resources.GetString("ButtonExit.AccessibleDescription")
        Me.ButtonExit.AccessibleName = resources.GetString("ButtonExit.AccessibleName")
        Me.ButtonExit.Anchor = CType(resources.GetObject("ButtonExit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonExit.BackgroundImage = CType(resources.GetObject("ButtonExit.BackgroundImage"), System.Drawing.Image)
        Me.ButtonExit.Dock = CType(resources.GetObject("ButtonExit.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonExit.Enabled = CType(resources.GetObject("ButtonExit.Enabled"), Boolean)
        Me.ButtonExit.FlatStyle = CType(resources.GetObject("ButtonExit.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonExit.Font = CType(resources.GetObject("ButtonExit.Font"), System.Drawing.Font)
        Me.ButtonExit.ForeColor = System.Drawing.Color.Black
        Me.ButtonExit.Image = CType(resources.GetObject("ButtonExit.Image"), System.Drawing.Image)
        Me.ButtonExit.ImageAlign = CType(resources.GetObject("ButtonExit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonExit.ImageIndex = CType(resources.GetObject("ButtonExit.ImageIndex"), Integer)
        Me.ButtonExit.ImeMode = CType(resources.GetObject("ButtonExit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonExit.Location = CType(resources.GetObject("ButtonExit.Location"), System.Drawing.Point)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.RightToLeft = CType(resources.GetObject("ButtonExit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonExit.Size = CType(resources.GetObject("ButtonExit.Size"), System.Drawing.Size)
        Me.ButtonExit.TabIndex = CType(resources.GetObject("ButtonExit.TabIndex"), Integer)
        Me.ButtonExit.Text = resources.GetString("ButtonExit.Text")
        Me.ButtonExit.TextAlign = CType(resources.GetObject("ButtonExit.TextAlign"), System.Drawing.ContentAlignment)
        Me.ButtonExit.Visible = CType(resources.GetObject("ButtonExit.Visible"), Boolean)
        '
        'LabelCopyright
        '
        Me.LabelCopyright.AccessibleDescription = resources.GetString("LabelCopyright.AccessibleDescription")
        Me.LabelCopyright.AccessibleName = resources.GetString("LabelCopyright.AccessibleName")
        Me.LabelCopyright.Anchor = CType(resources.GetObject("LabelCopyright.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelCopyright.AutoSize = CType(resources.GetObject("LabelCopyright.AutoSize"), Boolean)
        Me.LabelCopyright.BackColor = System.Drawing.Color.Transparent
        Me.LabelCopyright.Dock = CType(resources.GetObject("LabelCopyright.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelCopyright.Enabled = CType(resources.GetObject("LabelCopyright.Enabled"), Boolean)
        Me.LabelCopyright.Font = CType(resources.GetObject("LabelCopyright.Font"), System.Drawing.Font)
        Me.LabelCopyright.ForeColor = System.Drawing.Color.Gray
        Me.LabelCopyright.Image = CType(resources.GetObject("LabelCopyright.Image"), System.Drawing.Image)
        Me.LabelCopyright.ImageAlign = CType(resources.GetObject("LabelCopyright.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelCopyright.ImageIndex = CType(resources.GetObject("LabelCopyright.ImageIndex"), Integer)
        Me.LabelCopyright.ImeMode = CType(resources.GetObject("LabelCopyright.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelCopyright.Location = CType(resources.GetObject("LabelCopyright.Location"), System.Drawing.Point)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.RightToLeft = CType(resources.GetObject("LabelCopyright.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelCopyright.Size = CType(resources.GetObject("LabelCopyright.Size"), System.Drawing.Size)
        Me.LabelCopyright.TabIndex = CType(resources.GetObject("LabelCopyright.TabIndex"), Integer)
        Me.LabelCopyright.Text = resources.GetString("LabelCopyright.Text")
        Me.LabelCopyright.TextAlign = CType(resources.GetObject("LabelCopyright.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelCopyright.Visible = CType(resources.GetObject("LabelCopyright.Visible"), Boolean)
        '
        'LabelObleTia
        '
        Me.LabelObleTia.AccessibleDescription = resources.GetString("LabelObleTia.AccessibleDescription")
        Me.LabelObleTia.AccessibleName = resources.GetString("LabelObleTia.AccessibleName")
        Me.LabelObleTia.Anchor = CType(resources.GetObject("LabelObleTia.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabelObleTia.AutoSize = CType(resources.GetObject("LabelObleTia.AutoSize"), Boolean)
        Me.LabelObleTia.Dock = CType(resources.GetObject("LabelObleTia.Dock"), System.Windows.Forms.DockStyle)
        Me.LabelObleTia.Enabled = CType(resources.GetObject("LabelObleTia.Enabled"), Boolean)
        Me.LabelObleTia.Font = CType(resources.GetObject("LabelObleTia.Font"), System.Drawing.Font)
        Me.LabelObleTia.Image = CType(resources.GetObject("LabelObleTia.Image"), System.Drawing.Image)
        Me.LabelObleTia.ImageAlign = CType(resources.GetObject("LabelObleTia.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabelObleTia.ImageIndex = CType(resources.GetObject("LabelObleTia.ImageIndex"), Integer)
        Me.LabelObleTia.ImeMode = CType(resources.GetObject("LabelObleTia.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabelObleTia.Location = CType(resources.GetObject("LabelObleTia.Location"), System.Drawing.Point)
        Me.LabelObleTia.Name = "LabelObleTia"
        Me.LabelObleTia.RightToLeft = CType(resources.GetObject("LabelObleTia.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabelObleTia.Size = CType(resources.GetObject("LabelObleTia.Size"), System.Drawing.Size)
        Me.LabelObleTia.TabIndex = CType(resources.GetObject("LabelObleTia.TabIndex"), Integer)
        Me.LabelObleTia.Text = resources.GetString("LabelObleTia.Text")
        Me.LabelObleTia.TextAlign = CType(resources.GetObject("LabelObleTia.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabelObleTia.Visible = CType(resources.GetObject("LabelObleTia.Visible"), Boolean)
        '
        'NewEntry
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScale = False
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.LabelObleTia)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonKeyboardToggle)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.LabelIDCode)
        Me.Controls.Add(Me.TextBoxIDCode)
        Me.Controls.Add(Me.TextBoxSurname)
        Me.Controls.Add(Me.TextBoxFirstName)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button0)
        Me.Controls.Add(Me.ButtonBackSpace)
        Me.Controls.Add(Me.LabelLastName)
        Me.Controls.Add(Me.LabelFirstName)
        Me.Controls.Add(Me.ButtonSpace)
        Me.Controls.Add(Me.ButtonUnderScore)
        Me.Controls.Add(Me.ButtonHyphen)
        Me.Controls.Add(Me.ButtonFullStop)
        Me.Controls.Add(Me.ButtonAt)
        Me.Controls.Add(Me.ButtonM)
        Me.Controls.Add(Me.ButtonN)
        Me.Controls.Add(Me.ButtonB)
        Me.Controls.Add(Me.ButtonV)
        Me.Controls.Add(Me.ButtonC)
        Me.Controls.Add(Me.ButtonX)
        Me.Controls.Add(Me.ButtonZ)
        Me.Controls.Add(Me.ButtonL)
        Me.Controls.Add(Me.ButtonK)
        Me.Controls.Add(Me.ButtonJ)
        Me.Controls.Add(Me.ButtonH)
        Me.Controls.Add(Me.ButtonG)
        Me.Controls.Add(Me.ButtonF)
        Me.Controls.Add(Me.ButtonD)
        Me.Controls.Add(Me.ButtonS)
        Me.Controls.Add(Me.ButtonA)
        Me.Controls.Add(Me.ButtonP)
        Me.Controls.Add(Me.ButtonO)
        Me.Controls.Add(Me.ButtonI)
        Me.Controls.Add(Me.ButtonU)
        Me.Controls.Add(Me.ButtonY)
        Me.Controls.Add(Me.ButtonT)
        Me.Controls.Add(Me.ButtonR)
        Me.Controls.Add(Me.ButtonE)
        Me.Controls.Add(Me.ButtonW)
        Me.Controls.Add(Me.ButtonQ)
        Me.Controls.Add(Me.LabelSite)
        Me.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "NewEntry"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub

End Class
