Partial Class Avvio_stampe
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_stampe))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command82 = New System.Windows.Forms.Button()
		Me.SSTab1 = New System.Windows.Forms.TabControl()
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.Command12 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command43 = New System.Windows.Forms.Button()
		Me.Command42 = New System.Windows.Forms.Button()
		Me.Command10 = New System.Windows.Forms.Button()
		Me.Command17 = New System.Windows.Forms.Button()
		Me.Button9 = New System.Windows.Forms.Button()
		Me.Command22 = New System.Windows.Forms.Button()
		Me.Command21 = New System.Windows.Forms.Button()
		Me.Command20 = New System.Windows.Forms.Button()
		Me.Command16 = New System.Windows.Forms.Button()
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me.Command15 = New System.Windows.Forms.Button()
		Me.Command13 = New System.Windows.Forms.Button()
		Me.Command14 = New System.Windows.Forms.Button()
		Me.Command11 = New System.Windows.Forms.Button()
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
		Me.SSTab2 = New System.Windows.Forms.TabControl()
		Me._SSTab2_TabPage0 = New System.Windows.Forms.TabPage()
		Me.Command66 = New System.Windows.Forms.Button()
		Me.Command68 = New System.Windows.Forms.Button()
		Me.Command41 = New System.Windows.Forms.Button()
		Me.Command40 = New System.Windows.Forms.Button()
		Me.Command62 = New System.Windows.Forms.Button()
		Me.Command63 = New System.Windows.Forms.Button()
		Me.Command64 = New System.Windows.Forms.Button()
		Me.Command65 = New System.Windows.Forms.Button()
		Me.Command67 = New System.Windows.Forms.Button()
		Me.Command69 = New System.Windows.Forms.Button()
		Me.Command70 = New System.Windows.Forms.Button()
		Me._SSTab2_TabPage1 = New System.Windows.Forms.TabPage()
		Me.Command35 = New System.Windows.Forms.Button()
		Me.Command38 = New System.Windows.Forms.Button()
		Me._SSTab2_TabPage2 = New System.Windows.Forms.TabPage()
		Me.Command79 = New System.Windows.Forms.Button()
		Me.Command78 = New System.Windows.Forms.Button()
		Me.Command77 = New System.Windows.Forms.Button()
		Me.Command76 = New System.Windows.Forms.Button()
		Me.Command75 = New System.Windows.Forms.Button()
		Me.Command73 = New System.Windows.Forms.Button()
		Me.Command74 = New System.Windows.Forms.Button()
		Me.Command71 = New System.Windows.Forms.Button()
		Me._SSTab2_TabPage3 = New System.Windows.Forms.TabPage()
		Me.Command81 = New System.Windows.Forms.Button()
		Me.Command80 = New System.Windows.Forms.Button()
		Me.Command72 = New System.Windows.Forms.Button()
		Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
		Me.Command34 = New System.Windows.Forms.Button()
		Me.Command33 = New System.Windows.Forms.Button()
		Me.Command24 = New System.Windows.Forms.Button()
		Me.Command25 = New System.Windows.Forms.Button()
		Me.Command26 = New System.Windows.Forms.Button()
		Me.Command30 = New System.Windows.Forms.Button()
		Me.Command31 = New System.Windows.Forms.Button()
		Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
		Me.Button4 = New System.Windows.Forms.Button()
		Me.Command57 = New System.Windows.Forms.Button()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command36 = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command32 = New System.Windows.Forms.Button()
		Me.Command23 = New System.Windows.Forms.Button()
		Me._SSTab1_TabPage6 = New System.Windows.Forms.TabPage()
		Me.Command56 = New System.Windows.Forms.Button()
		Me.Command51 = New System.Windows.Forms.Button()
		Me.Command50 = New System.Windows.Forms.Button()
		Me.Command53 = New System.Windows.Forms.Button()
		Me.Command58 = New System.Windows.Forms.Button()
		Me.Command54 = New System.Windows.Forms.Button()
		Me.Command55 = New System.Windows.Forms.Button()
		Me.Command27 = New System.Windows.Forms.Button()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.SSTab1.SuspendLayout
		Me._SSTab1_TabPage0.SuspendLayout
		Me._SSTab1_TabPage1.SuspendLayout
		Me._SSTab1_TabPage2.SuspendLayout
		Me.SSTab2.SuspendLayout
		Me._SSTab2_TabPage0.SuspendLayout
		Me._SSTab2_TabPage1.SuspendLayout
		Me._SSTab2_TabPage2.SuspendLayout
		Me._SSTab2_TabPage3.SuspendLayout
		Me._SSTab1_TabPage3.SuspendLayout
		Me._SSTab1_TabPage4.SuspendLayout
		Me._SSTab1_TabPage6.SuspendLayout
		Me.SuspendLayout
		'
		'Command82
		'
		Me.Command82.BackColor = System.Drawing.SystemColors.Control
		Me.Command82.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command82.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command82.Location = New System.Drawing.Point(538, 407)
		Me.Command82.Name = "Command82"
		Me.Command82.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command82.Size = New System.Drawing.Size(145, 49)
		Me.Command82.TabIndex = 91
		Me.Command82.Text = "Stored Procedures"
		Me.ToolTip1.SetToolTip(Me.Command82, "Aggiorna valori progetti")
		Me.Command82.UseVisualStyleBackColor = false
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage6)
		Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(9, 40)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(819, 361)
		Me.SSTab1.TabIndex = 2
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.Command12)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command2)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command1)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command43)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command42)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command10)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command17)
		Me._SSTab1_TabPage0.Controls.Add(Me.Button9)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command22)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command21)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command20)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command16)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(811, 335)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Anagrafiche di base"
		Me._SSTab1_TabPage0.UseVisualStyleBackColor = true
		'
		'Command12
		'
		Me.Command12.BackColor = System.Drawing.SystemColors.Control
		Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command12.Image = CType(resources.GetObject("Command12.Image"),System.Drawing.Image)
		Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command12.Location = New System.Drawing.Point(506, 105)
		Me.Command12.Name = "Command12"
		Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command12.Size = New System.Drawing.Size(190, 58)
		Me.Command12.TabIndex = 3
		Me.Command12.Text = "Condizioni di pagamento"
		Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command12.UseVisualStyleBackColor = false
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"),System.Drawing.Image)
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(310, 171)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(190, 58)
		Me.Command2.TabIndex = 4
		Me.Command2.Text = "Comuni"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = false
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"),System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(114, 171)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(190, 58)
		Me.Command1.TabIndex = 5
		Me.Command1.Text = "Stati"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = false
		'
		'Command43
		'
		Me.Command43.BackColor = System.Drawing.SystemColors.Control
		Me.Command43.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command43.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command43.Image = CType(resources.GetObject("Command43.Image"),System.Drawing.Image)
		Me.Command43.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command43.Location = New System.Drawing.Point(506, 237)
		Me.Command43.Name = "Command43"
		Me.Command43.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command43.Size = New System.Drawing.Size(190, 58)
		Me.Command43.TabIndex = 6
		Me.Command43.Text = "Riclassificazioni IV Dir. Cee"
		Me.Command43.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command43.UseVisualStyleBackColor = false
		'
		'Command42
		'
		Me.Command42.BackColor = System.Drawing.SystemColors.Control
		Me.Command42.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command42.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command42.Image = CType(resources.GetObject("Command42.Image"),System.Drawing.Image)
		Me.Command42.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command42.Location = New System.Drawing.Point(114, 237)
		Me.Command42.Name = "Command42"
		Me.Command42.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command42.Size = New System.Drawing.Size(190, 58)
		Me.Command42.TabIndex = 7
		Me.Command42.Text = "Piano dei conti"
		Me.Command42.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command42.UseVisualStyleBackColor = false
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"),System.Drawing.Image)
		Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command10.Location = New System.Drawing.Point(310, 237)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(190, 58)
		Me.Command10.TabIndex = 8
		Me.Command10.Text = "Riclassificazioni B Items"
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command10.UseVisualStyleBackColor = false
		'
		'Command17
		'
		Me.Command17.BackColor = System.Drawing.SystemColors.Control
		Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command17.Image = CType(resources.GetObject("Command17.Image"),System.Drawing.Image)
		Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command17.Location = New System.Drawing.Point(114, 105)
		Me.Command17.Name = "Command17"
		Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command17.Size = New System.Drawing.Size(190, 58)
		Me.Command17.TabIndex = 31
		Me.Command17.Text = "Scheda Contatti per Sede"
		Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command17.UseVisualStyleBackColor = false
		'
		'Button9
		'
		Me.Button9.BackColor = System.Drawing.SystemColors.Control
		Me.Button9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button9.Image = CType(resources.GetObject("Button9.Image"),System.Drawing.Image)
		Me.Button9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button9.Location = New System.Drawing.Point(506, 172)
		Me.Button9.Name = "Button9"
		Me.Button9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button9.Size = New System.Drawing.Size(190, 57)
		Me.Button9.TabIndex = 45
		Me.Button9.Text = "Piano dei Conti Completo"
		Me.Button9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button9.UseVisualStyleBackColor = false
		'
		'Command22
		'
		Me.Command22.BackColor = System.Drawing.SystemColors.Control
		Me.Command22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command22.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command22.Image = CType(resources.GetObject("Command22.Image"),System.Drawing.Image)
		Me.Command22.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command22.Location = New System.Drawing.Point(310, 39)
		Me.Command22.Name = "Command22"
		Me.Command22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command22.Size = New System.Drawing.Size(190, 58)
		Me.Command22.TabIndex = 32
		Me.Command22.Text = "Scheda Contatti per Stato"
		Me.Command22.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command22.UseVisualStyleBackColor = false
		'
		'Command21
		'
		Me.Command21.BackColor = System.Drawing.SystemColors.Control
		Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command21.Image = CType(resources.GetObject("Command21.Image"),System.Drawing.Image)
		Me.Command21.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command21.Location = New System.Drawing.Point(506, 39)
		Me.Command21.Name = "Command21"
		Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command21.Size = New System.Drawing.Size(190, 58)
		Me.Command21.TabIndex = 33
		Me.Command21.Text = "Scheda Contatti per Tipo"
		Me.Command21.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command21.UseVisualStyleBackColor = false
		'
		'Command20
		'
		Me.Command20.BackColor = System.Drawing.SystemColors.Control
		Me.Command20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command20.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command20.Image = CType(resources.GetObject("Command20.Image"),System.Drawing.Image)
		Me.Command20.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command20.Location = New System.Drawing.Point(114, 39)
		Me.Command20.Name = "Command20"
		Me.Command20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command20.Size = New System.Drawing.Size(190, 58)
		Me.Command20.TabIndex = 34
		Me.Command20.Text = "Contatti"
		Me.Command20.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command20.UseVisualStyleBackColor = false
		'
		'Command16
		'
		Me.Command16.BackColor = System.Drawing.SystemColors.Control
		Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command16.Image = CType(resources.GetObject("Command16.Image"),System.Drawing.Image)
		Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command16.Location = New System.Drawing.Point(310, 105)
		Me.Command16.Name = "Command16"
		Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command16.Size = New System.Drawing.Size(190, 58)
		Me.Command16.TabIndex = 59
		Me.Command16.Text = "Elenco Compatto"
		Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command16.UseVisualStyleBackColor = false
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.Command15)
		Me._SSTab1_TabPage1.Controls.Add(Me.Command13)
		Me._SSTab1_TabPage1.Controls.Add(Me.Command14)
		Me._SSTab1_TabPage1.Controls.Add(Me.Command11)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(811, 335)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Prima nota e contabilità"
		Me._SSTab1_TabPage1.UseVisualStyleBackColor = true
		'
		'Command15
		'
		Me.Command15.BackColor = System.Drawing.SystemColors.Control
		Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command15.Image = CType(resources.GetObject("Command15.Image"),System.Drawing.Image)
		Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command15.Location = New System.Drawing.Point(413, 170)
		Me.Command15.Name = "Command15"
		Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command15.Size = New System.Drawing.Size(187, 65)
		Me.Command15.TabIndex = 23
		Me.Command15.Text = "Mastri con C/P"
		Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command15.UseVisualStyleBackColor = false
		'
		'Command13
		'
		Me.Command13.BackColor = System.Drawing.SystemColors.Control
		Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command13.Image = CType(resources.GetObject("Command13.Image"),System.Drawing.Image)
		Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command13.Location = New System.Drawing.Point(413, 99)
		Me.Command13.Name = "Command13"
		Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command13.Size = New System.Drawing.Size(187, 65)
		Me.Command13.TabIndex = 60
		Me.Command13.Text = "Conciliazione Cassa e banche"
		Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command13.UseVisualStyleBackColor = false
		Me.Command13.Visible = false
		'
		'Command14
		'
		Me.Command14.BackColor = System.Drawing.SystemColors.Control
		Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command14.Image = CType(resources.GetObject("Command14.Image"),System.Drawing.Image)
		Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command14.Location = New System.Drawing.Point(210, 99)
		Me.Command14.Name = "Command14"
		Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command14.Size = New System.Drawing.Size(187, 65)
		Me.Command14.TabIndex = 24
		Me.Command14.Text = "Mastri "
		Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command14.UseVisualStyleBackColor = false
		'
		'Command11
		'
		Me.Command11.BackColor = System.Drawing.SystemColors.Control
		Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command11.Image = CType(resources.GetObject("Command11.Image"),System.Drawing.Image)
		Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command11.Location = New System.Drawing.Point(210, 170)
		Me.Command11.Name = "Command11"
		Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command11.Size = New System.Drawing.Size(187, 65)
		Me.Command11.TabIndex = 30
		Me.Command11.Text = "Giornale di contabilità"
		Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command11.UseVisualStyleBackColor = false
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Controls.Add(Me.SSTab2)
		Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Size = New System.Drawing.Size(811, 335)
		Me._SSTab1_TabPage2.TabIndex = 2
		Me._SSTab1_TabPage2.Text = "Buste paga e Badge"
		Me._SSTab1_TabPage2.UseVisualStyleBackColor = true
		'
		'SSTab2
		'
		Me.SSTab2.Controls.Add(Me._SSTab2_TabPage0)
		Me.SSTab2.Controls.Add(Me._SSTab2_TabPage1)
		Me.SSTab2.Controls.Add(Me._SSTab2_TabPage2)
		Me.SSTab2.Controls.Add(Me._SSTab2_TabPage3)
		Me.SSTab2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
		Me.SSTab2.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab2.Location = New System.Drawing.Point(97, 35)
		Me.SSTab2.Name = "SSTab2"
		Me.SSTab2.SelectedIndex = 0
		Me.SSTab2.Size = New System.Drawing.Size(617, 265)
		Me.SSTab2.TabIndex = 64
		'
		'_SSTab2_TabPage0
		'
		Me._SSTab2_TabPage0.Controls.Add(Me.Command66)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command68)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command41)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command40)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command62)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command63)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command64)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command65)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command67)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command69)
		Me._SSTab2_TabPage0.Controls.Add(Me.Command70)
		Me._SSTab2_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab2_TabPage0.Name = "_SSTab2_TabPage0"
		Me._SSTab2_TabPage0.Size = New System.Drawing.Size(609, 239)
		Me._SSTab2_TabPage0.TabIndex = 0
		Me._SSTab2_TabPage0.Text = "Buste Paga - Costi"
		'
		'Command66
		'
		Me.Command66.BackColor = System.Drawing.SystemColors.Control
		Me.Command66.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command66.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command66.Image = CType(resources.GetObject("Command66.Image"),System.Drawing.Image)
		Me.Command66.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command66.Location = New System.Drawing.Point(221, 123)
		Me.Command66.Name = "Command66"
		Me.Command66.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command66.Size = New System.Drawing.Size(166, 40)
		Me.Command66.TabIndex = 70
		Me.Command66.Text = "Local Staff Sede competenza"
		Me.Command66.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command66.UseVisualStyleBackColor = false
		'
		'Command68
		'
		Me.Command68.BackColor = System.Drawing.SystemColors.Control
		Me.Command68.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command68.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command68.Image = CType(resources.GetObject("Command68.Image"),System.Drawing.Image)
		Me.Command68.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command68.Location = New System.Drawing.Point(221, 171)
		Me.Command68.Name = "Command68"
		Me.Command68.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command68.Size = New System.Drawing.Size(166, 40)
		Me.Command68.TabIndex = 71
		Me.Command68.Text = "Riepilogo Per Progetto"
		Me.Command68.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command68.UseVisualStyleBackColor = false
		'
		'Command41
		'
		Me.Command41.BackColor = System.Drawing.SystemColors.Control
		Me.Command41.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command41.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command41.Image = CType(resources.GetObject("Command41.Image"),System.Drawing.Image)
		Me.Command41.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command41.Location = New System.Drawing.Point(40, 27)
		Me.Command41.Name = "Command41"
		Me.Command41.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command41.Size = New System.Drawing.Size(166, 40)
		Me.Command41.TabIndex = 72
		Me.Command41.Text = "Mese e progetto"
		Me.Command41.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command41.UseVisualStyleBackColor = false
		'
		'Command40
		'
		Me.Command40.BackColor = System.Drawing.SystemColors.Control
		Me.Command40.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command40.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command40.Image = CType(resources.GetObject("Command40.Image"),System.Drawing.Image)
		Me.Command40.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command40.Location = New System.Drawing.Point(402, 27)
		Me.Command40.Name = "Command40"
		Me.Command40.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command40.Size = New System.Drawing.Size(166, 40)
		Me.Command40.TabIndex = 73
		Me.Command40.Text = "Progetto e collaboratore"
		Me.Command40.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command40.UseVisualStyleBackColor = false
		'
		'Command62
		'
		Me.Command62.BackColor = System.Drawing.SystemColors.Control
		Me.Command62.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command62.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command62.Image = CType(resources.GetObject("Command62.Image"),System.Drawing.Image)
		Me.Command62.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command62.Location = New System.Drawing.Point(221, 27)
		Me.Command62.Name = "Command62"
		Me.Command62.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command62.Size = New System.Drawing.Size(166, 40)
		Me.Command62.TabIndex = 74
		Me.Command62.Text = "Sede competenza"
		Me.Command62.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command62.UseVisualStyleBackColor = false
		'
		'Command63
		'
		Me.Command63.BackColor = System.Drawing.SystemColors.Control
		Me.Command63.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command63.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command63.Image = CType(resources.GetObject("Command63.Image"),System.Drawing.Image)
		Me.Command63.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command63.Location = New System.Drawing.Point(40, 75)
		Me.Command63.Name = "Command63"
		Me.Command63.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command63.Size = New System.Drawing.Size(166, 40)
		Me.Command63.TabIndex = 75
		Me.Command63.Text = "Espatriati Per Progetto"
		Me.Command63.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command63.UseVisualStyleBackColor = false
		'
		'Command64
		'
		Me.Command64.BackColor = System.Drawing.SystemColors.Control
		Me.Command64.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command64.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command64.Image = CType(resources.GetObject("Command64.Image"),System.Drawing.Image)
		Me.Command64.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command64.Location = New System.Drawing.Point(221, 75)
		Me.Command64.Name = "Command64"
		Me.Command64.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command64.Size = New System.Drawing.Size(166, 40)
		Me.Command64.TabIndex = 76
		Me.Command64.Text = "Espatriati Sede competenza"
		Me.Command64.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command64.UseVisualStyleBackColor = false
		'
		'Command65
		'
		Me.Command65.BackColor = System.Drawing.SystemColors.Control
		Me.Command65.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command65.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command65.Image = CType(resources.GetObject("Command65.Image"),System.Drawing.Image)
		Me.Command65.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command65.Location = New System.Drawing.Point(40, 123)
		Me.Command65.Name = "Command65"
		Me.Command65.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command65.Size = New System.Drawing.Size(166, 40)
		Me.Command65.TabIndex = 77
		Me.Command65.Text = "Local Staff Per Progetto"
		Me.Command65.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command65.UseVisualStyleBackColor = false
		'
		'Command67
		'
		Me.Command67.BackColor = System.Drawing.SystemColors.Control
		Me.Command67.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command67.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command67.Image = CType(resources.GetObject("Command67.Image"),System.Drawing.Image)
		Me.Command67.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command67.Location = New System.Drawing.Point(40, 171)
		Me.Command67.Name = "Command67"
		Me.Command67.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command67.Size = New System.Drawing.Size(166, 40)
		Me.Command67.TabIndex = 78
		Me.Command67.Text = "Riepilogo Per Sede Comp"
		Me.Command67.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command67.UseVisualStyleBackColor = false
		'
		'Command69
		'
		Me.Command69.BackColor = System.Drawing.SystemColors.Control
		Me.Command69.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command69.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command69.Image = CType(resources.GetObject("Command69.Image"),System.Drawing.Image)
		Me.Command69.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command69.Location = New System.Drawing.Point(402, 171)
		Me.Command69.Name = "Command69"
		Me.Command69.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command69.Size = New System.Drawing.Size(166, 40)
		Me.Command69.TabIndex = 79
		Me.Command69.Text = "Riepilogo Per Anno"
		Me.Command69.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command69.UseVisualStyleBackColor = false
		'
		'Command70
		'
		Me.Command70.BackColor = System.Drawing.SystemColors.Control
		Me.Command70.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command70.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command70.Image = CType(resources.GetObject("Command70.Image"),System.Drawing.Image)
		Me.Command70.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command70.Location = New System.Drawing.Point(402, 75)
		Me.Command70.Name = "Command70"
		Me.Command70.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command70.Size = New System.Drawing.Size(166, 40)
		Me.Command70.TabIndex = 80
		Me.Command70.Text = "Collaboratori Sede"
		Me.Command70.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command70.UseVisualStyleBackColor = false
		'
		'_SSTab2_TabPage1
		'
		Me._SSTab2_TabPage1.Controls.Add(Me.Command35)
		Me._SSTab2_TabPage1.Controls.Add(Me.Command38)
		Me._SSTab2_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab2_TabPage1.Name = "_SSTab2_TabPage1"
		Me._SSTab2_TabPage1.Size = New System.Drawing.Size(609, 239)
		Me._SSTab2_TabPage1.TabIndex = 1
		Me._SSTab2_TabPage1.Text = "Buste Paga - Riepiloghi"
		'
		'Command35
		'
		Me.Command35.BackColor = System.Drawing.SystemColors.Control
		Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command35.Image = CType(resources.GetObject("Command35.Image"),System.Drawing.Image)
		Me.Command35.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command35.Location = New System.Drawing.Point(307, 91)
		Me.Command35.Name = "Command35"
		Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command35.Size = New System.Drawing.Size(163, 56)
		Me.Command35.TabIndex = 69
		Me.Command35.Text = "Rieplogo Buste"
		Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command35.UseVisualStyleBackColor = false
		'
		'Command38
		'
		Me.Command38.BackColor = System.Drawing.SystemColors.Control
		Me.Command38.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command38.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command38.Image = CType(resources.GetObject("Command38.Image"),System.Drawing.Image)
		Me.Command38.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command38.Location = New System.Drawing.Point(139, 91)
		Me.Command38.Name = "Command38"
		Me.Command38.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command38.Size = New System.Drawing.Size(163, 56)
		Me.Command38.TabIndex = 68
		Me.Command38.Text = "Collaboratori da pagare"
		Me.Command38.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command38.UseVisualStyleBackColor = false
		'
		'_SSTab2_TabPage2
		'
		Me._SSTab2_TabPage2.Controls.Add(Me.Command79)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command78)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command77)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command76)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command75)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command73)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command74)
		Me._SSTab2_TabPage2.Controls.Add(Me.Command71)
		Me._SSTab2_TabPage2.Location = New System.Drawing.Point(4, 22)
		Me._SSTab2_TabPage2.Name = "_SSTab2_TabPage2"
		Me._SSTab2_TabPage2.Size = New System.Drawing.Size(609, 239)
		Me._SSTab2_TabPage2.TabIndex = 2
		Me._SSTab2_TabPage2.Text = "Costi Badge"
		'
		'Command79
		'
		Me.Command79.BackColor = System.Drawing.SystemColors.Control
		Me.Command79.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command79.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command79.Image = CType(resources.GetObject("Command79.Image"),System.Drawing.Image)
		Me.Command79.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command79.Location = New System.Drawing.Point(36, 151)
		Me.Command79.Name = "Command79"
		Me.Command79.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command79.Size = New System.Drawing.Size(177, 56)
		Me.Command79.TabIndex = 86
		Me.Command79.Text = "Riepilogo"
		Me.Command79.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command79.UseVisualStyleBackColor = false
		'
		'Command78
		'
		Me.Command78.BackColor = System.Drawing.SystemColors.Control
		Me.Command78.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command78.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command78.Image = CType(resources.GetObject("Command78.Image"),System.Drawing.Image)
		Me.Command78.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command78.Location = New System.Drawing.Point(396, 151)
		Me.Command78.Name = "Command78"
		Me.Command78.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command78.Size = New System.Drawing.Size(177, 56)
		Me.Command78.TabIndex = 85
		Me.Command78.Text = "Riepilogo Per Progetto"
		Me.Command78.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command78.UseVisualStyleBackColor = false
		'
		'Command77
		'
		Me.Command77.BackColor = System.Drawing.SystemColors.Control
		Me.Command77.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command77.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command77.Image = CType(resources.GetObject("Command77.Image"),System.Drawing.Image)
		Me.Command77.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command77.Location = New System.Drawing.Point(216, 151)
		Me.Command77.Name = "Command77"
		Me.Command77.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command77.Size = New System.Drawing.Size(177, 56)
		Me.Command77.TabIndex = 84
		Me.Command77.Text = "Riepilogo Per Sede Comp."
		Me.Command77.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command77.UseVisualStyleBackColor = false
		'
		'Command76
		'
		Me.Command76.BackColor = System.Drawing.SystemColors.Control
		Me.Command76.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command76.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command76.Image = CType(resources.GetObject("Command76.Image"),System.Drawing.Image)
		Me.Command76.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command76.Location = New System.Drawing.Point(216, 91)
		Me.Command76.Name = "Command76"
		Me.Command76.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command76.Size = New System.Drawing.Size(177, 56)
		Me.Command76.TabIndex = 83
		Me.Command76.Text = "Badge - Selezione Tipo"
		Me.Command76.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command76.UseVisualStyleBackColor = false
		'
		'Command75
		'
		Me.Command75.BackColor = System.Drawing.SystemColors.Control
		Me.Command75.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command75.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command75.Image = CType(resources.GetObject("Command75.Image"),System.Drawing.Image)
		Me.Command75.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command75.Location = New System.Drawing.Point(36, 91)
		Me.Command75.Name = "Command75"
		Me.Command75.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command75.Size = New System.Drawing.Size(177, 56)
		Me.Command75.TabIndex = 82
		Me.Command75.Text = "Badge"
		Me.Command75.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command75.UseVisualStyleBackColor = false
		'
		'Command73
		'
		Me.Command73.BackColor = System.Drawing.SystemColors.Control
		Me.Command73.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command73.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command73.Image = CType(resources.GetObject("Command73.Image"),System.Drawing.Image)
		Me.Command73.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command73.Location = New System.Drawing.Point(396, 31)
		Me.Command73.Name = "Command73"
		Me.Command73.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command73.Size = New System.Drawing.Size(177, 56)
		Me.Command73.TabIndex = 81
		Me.Command73.Text = "Sede Competenza"
		Me.Command73.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command73.UseVisualStyleBackColor = false
		'
		'Command74
		'
		Me.Command74.BackColor = System.Drawing.SystemColors.Control
		Me.Command74.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command74.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command74.Image = CType(resources.GetObject("Command74.Image"),System.Drawing.Image)
		Me.Command74.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command74.Location = New System.Drawing.Point(216, 31)
		Me.Command74.Name = "Command74"
		Me.Command74.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command74.Size = New System.Drawing.Size(177, 56)
		Me.Command74.TabIndex = 67
		Me.Command74.Text = "Mese e Sede Competenza"
		Me.Command74.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command74.UseVisualStyleBackColor = false
		'
		'Command71
		'
		Me.Command71.BackColor = System.Drawing.SystemColors.Control
		Me.Command71.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command71.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command71.Image = CType(resources.GetObject("Command71.Image"),System.Drawing.Image)
		Me.Command71.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command71.Location = New System.Drawing.Point(36, 31)
		Me.Command71.Name = "Command71"
		Me.Command71.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command71.Size = New System.Drawing.Size(177, 56)
		Me.Command71.TabIndex = 66
		Me.Command71.Text = "Mese Progetto"
		Me.Command71.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command71.UseVisualStyleBackColor = false
		'
		'_SSTab2_TabPage3
		'
		Me._SSTab2_TabPage3.Controls.Add(Me.Command81)
		Me._SSTab2_TabPage3.Controls.Add(Me.Command80)
		Me._SSTab2_TabPage3.Controls.Add(Me.Command72)
		Me._SSTab2_TabPage3.Location = New System.Drawing.Point(4, 22)
		Me._SSTab2_TabPage3.Name = "_SSTab2_TabPage3"
		Me._SSTab2_TabPage3.Size = New System.Drawing.Size(609, 239)
		Me._SSTab2_TabPage3.TabIndex = 3
		Me._SSTab2_TabPage3.Text = "Ricavi Badge"
		'
		'Command81
		'
		Me.Command81.BackColor = System.Drawing.SystemColors.Control
		Me.Command81.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command81.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command81.Image = CType(resources.GetObject("Command81.Image"),System.Drawing.Image)
		Me.Command81.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command81.Location = New System.Drawing.Point(216, 91)
		Me.Command81.Name = "Command81"
		Me.Command81.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command81.Size = New System.Drawing.Size(177, 56)
		Me.Command81.TabIndex = 88
		Me.Command81.Text = "Ricavi Badge Parziali"
		Me.Command81.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command81.UseVisualStyleBackColor = false
		'
		'Command80
		'
		Me.Command80.BackColor = System.Drawing.SystemColors.Control
		Me.Command80.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command80.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command80.Image = CType(resources.GetObject("Command80.Image"),System.Drawing.Image)
		Me.Command80.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command80.Location = New System.Drawing.Point(400, 91)
		Me.Command80.Name = "Command80"
		Me.Command80.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command80.Size = New System.Drawing.Size(177, 56)
		Me.Command80.TabIndex = 87
		Me.Command80.Text = "Ricavi Badge - Riepilogo"
		Me.Command80.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command80.UseVisualStyleBackColor = false
		'
		'Command72
		'
		Me.Command72.BackColor = System.Drawing.SystemColors.Control
		Me.Command72.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command72.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command72.Image = CType(resources.GetObject("Command72.Image"),System.Drawing.Image)
		Me.Command72.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command72.Location = New System.Drawing.Point(32, 91)
		Me.Command72.Name = "Command72"
		Me.Command72.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command72.Size = New System.Drawing.Size(177, 56)
		Me.Command72.TabIndex = 65
		Me.Command72.Text = "Ricavi Badge"
		Me.Command72.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command72.UseVisualStyleBackColor = false
		'
		'_SSTab1_TabPage3
		'
		Me._SSTab1_TabPage3.Controls.Add(Me.Command34)
		Me._SSTab1_TabPage3.Controls.Add(Me.Command33)
		Me._SSTab1_TabPage3.Controls.Add(Me.Command24)
		Me._SSTab1_TabPage3.Controls.Add(Me.Command25)
		Me._SSTab1_TabPage3.Controls.Add(Me.Command26)
		Me._SSTab1_TabPage3.Controls.Add(Me.Command30)
		Me._SSTab1_TabPage3.Controls.Add(Me.Command31)
		Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
		Me._SSTab1_TabPage3.Size = New System.Drawing.Size(811, 335)
		Me._SSTab1_TabPage3.TabIndex = 3
		Me._SSTab1_TabPage3.Text = "Operazioni Valute"
		Me._SSTab1_TabPage3.UseVisualStyleBackColor = true
		'
		'Command34
		'
		Me.Command34.BackColor = System.Drawing.SystemColors.Control
		Me.Command34.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command34.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command34.Image = CType(resources.GetObject("Command34.Image"),System.Drawing.Image)
		Me.Command34.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command34.Location = New System.Drawing.Point(515, 206)
		Me.Command34.Name = "Command34"
		Me.Command34.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command34.Size = New System.Drawing.Size(182, 56)
		Me.Command34.TabIndex = 22
		Me.Command34.Text = "Invio Valuta alle sedi"
		Me.Command34.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command34.UseVisualStyleBackColor = false
		'
		'Command33
		'
		Me.Command33.BackColor = System.Drawing.SystemColors.Control
		Me.Command33.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command33.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command33.Image = CType(resources.GetObject("Command33.Image"),System.Drawing.Image)
		Me.Command33.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command33.Location = New System.Drawing.Point(318, 206)
		Me.Command33.Name = "Command33"
		Me.Command33.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command33.Size = New System.Drawing.Size(182, 56)
		Me.Command33.TabIndex = 21
		Me.Command33.Text = "Invio Valuta in Loco"
		Me.Command33.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command33.UseVisualStyleBackColor = false
		'
		'Command24
		'
		Me.Command24.BackColor = System.Drawing.SystemColors.Control
		Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command24.Image = CType(resources.GetObject("Command24.Image"),System.Drawing.Image)
		Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command24.Location = New System.Drawing.Point(515, 139)
		Me.Command24.Name = "Command24"
		Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command24.Size = New System.Drawing.Size(182, 56)
		Me.Command24.TabIndex = 20
		Me.Command24.Text = "Movimenti fondi ai progetti"
		Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command24.UseVisualStyleBackColor = false
		'
		'Command25
		'
		Me.Command25.BackColor = System.Drawing.SystemColors.Control
		Me.Command25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command25.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command25.Image = CType(resources.GetObject("Command25.Image"),System.Drawing.Image)
		Me.Command25.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command25.Location = New System.Drawing.Point(318, 72)
		Me.Command25.Name = "Command25"
		Me.Command25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command25.Size = New System.Drawing.Size(182, 56)
		Me.Command25.TabIndex = 19
		Me.Command25.Text = "Valuta ricevuta sul pr. (progr.)"
		Me.Command25.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command25.UseVisualStyleBackColor = false
		'
		'Command26
		'
		Me.Command26.BackColor = System.Drawing.SystemColors.Control
		Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command26.Image = CType(resources.GetObject("Command26.Image"),System.Drawing.Image)
		Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command26.Location = New System.Drawing.Point(318, 139)
		Me.Command26.Name = "Command26"
		Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command26.Size = New System.Drawing.Size(182, 56)
		Me.Command26.TabIndex = 18
		Me.Command26.Text = "Valuta ricevuta sul progetto"
		Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command26.UseVisualStyleBackColor = false
		'
		'Command30
		'
		Me.Command30.BackColor = System.Drawing.SystemColors.Control
		Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command30.Image = CType(resources.GetObject("Command30.Image"),System.Drawing.Image)
		Me.Command30.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command30.Location = New System.Drawing.Point(114, 72)
		Me.Command30.Name = "Command30"
		Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command30.Size = New System.Drawing.Size(182, 56)
		Me.Command30.TabIndex = 17
		Me.Command30.Text = "Tassi di cambio"
		Me.Command30.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command30.UseVisualStyleBackColor = false
		'
		'Command31
		'
		Me.Command31.BackColor = System.Drawing.SystemColors.Control
		Me.Command31.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command31.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command31.Image = CType(resources.GetObject("Command31.Image"),System.Drawing.Image)
		Me.Command31.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command31.Location = New System.Drawing.Point(114, 139)
		Me.Command31.Name = "Command31"
		Me.Command31.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command31.Size = New System.Drawing.Size(182, 56)
		Me.Command31.TabIndex = 16
		Me.Command31.Text = "Valute progetti"
		Me.Command31.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command31.UseVisualStyleBackColor = false
		'
		'_SSTab1_TabPage4
		'
		Me._SSTab1_TabPage4.Controls.Add(Me.Button4)
		Me._SSTab1_TabPage4.Controls.Add(Me.Command57)
		Me._SSTab1_TabPage4.Controls.Add(Me.Command6)
		Me._SSTab1_TabPage4.Controls.Add(Me.Command36)
		Me._SSTab1_TabPage4.Controls.Add(Me.Command3)
		Me._SSTab1_TabPage4.Controls.Add(Me.Command32)
		Me._SSTab1_TabPage4.Controls.Add(Me.Command23)
		Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
		Me._SSTab1_TabPage4.Size = New System.Drawing.Size(811, 335)
		Me._SSTab1_TabPage4.TabIndex = 4
		Me._SSTab1_TabPage4.Text = "Progetti"
		Me._SSTab1_TabPage4.UseVisualStyleBackColor = true
		'
		'Button4
		'
		Me.Button4.BackColor = System.Drawing.SystemColors.Control
		Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button4.Image = CType(resources.GetObject("Button4.Image"),System.Drawing.Image)
		Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button4.Location = New System.Drawing.Point(309, 170)
		Me.Button4.Name = "Button4"
		Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button4.Size = New System.Drawing.Size(193, 57)
		Me.Button4.TabIndex = 57
		Me.Button4.Text = "Progetti Per Area Attività"
		Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button4.UseVisualStyleBackColor = false
		'
		'Command57
		'
		Me.Command57.BackColor = System.Drawing.SystemColors.Control
		Me.Command57.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command57.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command57.Image = CType(resources.GetObject("Command57.Image"),System.Drawing.Image)
		Me.Command57.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command57.Location = New System.Drawing.Point(109, 170)
		Me.Command57.Name = "Command57"
		Me.Command57.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command57.Size = New System.Drawing.Size(193, 57)
		Me.Command57.TabIndex = 55
		Me.Command57.Text = "Progetti per Stato"
		Me.Command57.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command57.UseVisualStyleBackColor = false
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"),System.Drawing.Image)
		Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command6.Location = New System.Drawing.Point(109, 103)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(193, 57)
		Me.Command6.TabIndex = 25
		Me.Command6.Text = "Progetti per anno Avvio"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command6.UseVisualStyleBackColor = false
		'
		'Command36
		'
		Me.Command36.BackColor = System.Drawing.SystemColors.Control
		Me.Command36.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command36.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command36.Image = CType(resources.GetObject("Command36.Image"),System.Drawing.Image)
		Me.Command36.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command36.Location = New System.Drawing.Point(509, 237)
		Me.Command36.Name = "Command36"
		Me.Command36.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command36.Size = New System.Drawing.Size(193, 57)
		Me.Command36.TabIndex = 28
		Me.Command36.Text = "Scheda Controllo Progetti"
		Me.Command36.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command36.UseVisualStyleBackColor = false
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"),System.Drawing.Image)
		Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command3.Location = New System.Drawing.Point(509, 103)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(193, 57)
		Me.Command3.TabIndex = 27
		Me.Command3.Text = "Progetti di una sede"
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command3.UseVisualStyleBackColor = false
		'
		'Command32
		'
		Me.Command32.BackColor = System.Drawing.SystemColors.Control
		Me.Command32.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command32.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command32.Image = CType(resources.GetObject("Command32.Image"),System.Drawing.Image)
		Me.Command32.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command32.Location = New System.Drawing.Point(309, 103)
		Me.Command32.Name = "Command32"
		Me.Command32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command32.Size = New System.Drawing.Size(193, 57)
		Me.Command32.TabIndex = 26
		Me.Command32.Text = "Progetti per sede competenza"
		Me.Command32.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command32.UseVisualStyleBackColor = false
		'
		'Command23
		'
		Me.Command23.BackColor = System.Drawing.SystemColors.Control
		Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command23.Image = CType(resources.GetObject("Command23.Image"),System.Drawing.Image)
		Me.Command23.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command23.Location = New System.Drawing.Point(509, 170)
		Me.Command23.Name = "Command23"
		Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command23.Size = New System.Drawing.Size(193, 57)
		Me.Command23.TabIndex = 29
		Me.Command23.Text = "Scadenze Amministrative"
		Me.Command23.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command23.UseVisualStyleBackColor = false
		'
		'_SSTab1_TabPage6
		'
		Me._SSTab1_TabPage6.Controls.Add(Me.Command56)
		Me._SSTab1_TabPage6.Controls.Add(Me.Command51)
		Me._SSTab1_TabPage6.Controls.Add(Me.Command50)
		Me._SSTab1_TabPage6.Controls.Add(Me.Command53)
		Me._SSTab1_TabPage6.Controls.Add(Me.Command58)
		Me._SSTab1_TabPage6.Controls.Add(Me.Command54)
		Me._SSTab1_TabPage6.Controls.Add(Me.Command55)
		Me._SSTab1_TabPage6.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage6.Name = "_SSTab1_TabPage6"
		Me._SSTab1_TabPage6.Size = New System.Drawing.Size(811, 335)
		Me._SSTab1_TabPage6.TabIndex = 6
		Me._SSTab1_TabPage6.Text = "Certificazioni - F 24"
		Me._SSTab1_TabPage6.UseVisualStyleBackColor = true
		'
		'Command56
		'
		Me.Command56.BackColor = System.Drawing.SystemColors.Control
		Me.Command56.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command56.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command56.Image = CType(resources.GetObject("Command56.Image"),System.Drawing.Image)
		Me.Command56.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command56.Location = New System.Drawing.Point(502, 64)
		Me.Command56.Name = "Command56"
		Me.Command56.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command56.Size = New System.Drawing.Size(177, 65)
		Me.Command56.TabIndex = 52
		Me.Command56.Text = "F 24 Riepilogo Mensile"
		Me.Command56.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command56.UseVisualStyleBackColor = false
		'
		'Command51
		'
		Me.Command51.BackColor = System.Drawing.SystemColors.Control
		Me.Command51.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command51.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command51.Image = CType(resources.GetObject("Command51.Image"),System.Drawing.Image)
		Me.Command51.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command51.Location = New System.Drawing.Point(132, 136)
		Me.Command51.Name = "Command51"
		Me.Command51.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command51.Size = New System.Drawing.Size(177, 65)
		Me.Command51.TabIndex = 47
		Me.Command51.Text = "Certificazioni F 24 "
		Me.Command51.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command51.UseVisualStyleBackColor = false
		'
		'Command50
		'
		Me.Command50.BackColor = System.Drawing.SystemColors.Control
		Me.Command50.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command50.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command50.Image = CType(resources.GetObject("Command50.Image"),System.Drawing.Image)
		Me.Command50.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command50.Location = New System.Drawing.Point(502, 207)
		Me.Command50.Name = "Command50"
		Me.Command50.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command50.Size = New System.Drawing.Size(177, 65)
		Me.Command50.TabIndex = 54
		Me.Command50.Text = "F 24 - Loco"
		Me.Command50.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command50.UseVisualStyleBackColor = false
		'
		'Command53
		'
		Me.Command53.BackColor = System.Drawing.SystemColors.Control
		Me.Command53.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command53.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command53.Image = CType(resources.GetObject("Command53.Image"),System.Drawing.Image)
		Me.Command53.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command53.Location = New System.Drawing.Point(502, 136)
		Me.Command53.Name = "Command53"
		Me.Command53.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command53.Size = New System.Drawing.Size(177, 65)
		Me.Command53.TabIndex = 49
		Me.Command53.Text = "Riepiloghi Versamenti F 24 "
		Me.Command53.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command53.UseVisualStyleBackColor = false
		'
		'Command58
		'
		Me.Command58.BackColor = System.Drawing.SystemColors.Control
		Me.Command58.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command58.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command58.Image = CType(resources.GetObject("Command58.Image"),System.Drawing.Image)
		Me.Command58.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command58.Location = New System.Drawing.Point(132, 64)
		Me.Command58.Name = "Command58"
		Me.Command58.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command58.Size = New System.Drawing.Size(177, 65)
		Me.Command58.TabIndex = 53
		Me.Command58.Text = "F 24 "
		Me.Command58.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command58.UseVisualStyleBackColor = false
		'
		'Command54
		'
		Me.Command54.BackColor = System.Drawing.SystemColors.Control
		Me.Command54.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command54.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command54.Image = CType(resources.GetObject("Command54.Image"),System.Drawing.Image)
		Me.Command54.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command54.Location = New System.Drawing.Point(317, 64)
		Me.Command54.Name = "Command54"
		Me.Command54.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command54.Size = New System.Drawing.Size(177, 65)
		Me.Command54.TabIndex = 50
		Me.Command54.Text = "F 24 - Movimenti Mensili"
		Me.Command54.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command54.UseVisualStyleBackColor = false
		'
		'Command55
		'
		Me.Command55.BackColor = System.Drawing.SystemColors.Control
		Me.Command55.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command55.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command55.Image = CType(resources.GetObject("Command55.Image"),System.Drawing.Image)
		Me.Command55.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command55.Location = New System.Drawing.Point(317, 136)
		Me.Command55.Name = "Command55"
		Me.Command55.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command55.Size = New System.Drawing.Size(177, 65)
		Me.Command55.TabIndex = 51
		Me.Command55.Text = "Riepiloghi Certificazioni F 24 "
		Me.Command55.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command55.UseVisualStyleBackColor = false
		'
		'Command27
		'
		Me.Command27.BackColor = System.Drawing.SystemColors.Control
		Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command27.Image = CType(resources.GetObject("Command27.Image"),System.Drawing.Image)
		Me.Command27.Location = New System.Drawing.Point(683, 407)
		Me.Command27.Name = "Command27"
		Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command27.Size = New System.Drawing.Size(145, 49)
		Me.Command27.TabIndex = 0
		Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command27.UseVisualStyleBackColor = false
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 444)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(524, 9)
		Me.ProgressBar1.TabIndex = 63
		Me.ProgressBar1.Visible = false
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-189, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1211, 29)
		Me.Label21.TabIndex = 1
		Me.Label21.Text = "Reports "
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Command1
		'
		Me.Command1.Text = "Country"
		'
		'Command10
		'
		Me.Command10.Text = "Reclassifications B Lines"
		'
		'Command11
		'
		Me.Command11.Text = "Journal of Accounting"
		'
		'Command12
		'
		Me.Command12.Text = "Terms of payment"
		'
		'Command13
		'
		Me.Command13.Text = "Cash and bank reconciliation"
		'
		'Command14
		'
		Me.Command14.Text = "Accounts"
		'
		'Command15
		'
		Me.Command15.Text = "Account with C/A"
		'
		'Command16
		'
		Me.Command16.Text = "Compact List"
		'
		'Command17
		'
		Me.Command17.Text = "Deb/Creditors by Branch"
		'
		'Command2
		'
		Me.Command2.Text = "Towns"
		'
		'Command20
		'
		Me.Command20.Text = "Deb/Creditor"
		'
		'Command21
		'
		Me.Command21.Text = "Deb/Creditors by Kind"
		'
		'Command22
		'
		Me.Command22.Text = "Deb/Creditors by  Country"
		'
		'Command23
		'
		Me.Command23.Text = "Admin dead-dates"
		'
		'Command24
		'
		Me.Command24.Text = "Movements of funds to projects"
		'
		'Command25
		'
		Me.Command25.Text = "Curr  received for pr. (progr.)"
		'
		'Command26
		'
		Me.Command26.Text = "Curr  received for project"
		'
		'Command3
		'
		Me.Command3.Text = "Projects by branch"
		'
		'Command30
		'
		Me.Command30.Text = "Exchange Rates"
		'
		'Command31
		'
		Me.Command31.Text = "Curr  by projects"
		'
		'Command32
		'
		Me.Command32.Text = "Projects by Branch"
		'
		'Command33
		'
		Me.Command33.Text = "Sent currency to the branch"
		'
		'Command34
		'
		Me.Command34.Text = "Sent currency to the branch"
		'
		'Command35
		'
		Me.Command35.Text = "Summary Staff"
		'
		'Command36
		'
		Me.Command36.Text = "Check-list by projects"
		'
		'Command38
		'
		Me.Command38.Text = "Employees to be paid"
		'
		'Command40
		'
		Me.Command40.Text = "Project and staff"
		'
		'Command41
		'
		Me.Command41.Text = "Month and project"
		'
		'Command42
		'
		Me.Command42.Text = "Chart of Accounts"
		'
		'Command43
		'
		Me.Command43.Text = "EU Reclassification"
		'
		'Command50
		'
		Me.Command50.Text = "F 24 - Field"
		'
		'Command51
		'
		Me.Command51.Text = "Certifications F 24"
		'
		'Command53
		'
		Me.Command53.Text = "Summaries Payments F 24"
		'
		'Command54
		'
		Me.Command54.Text = "F 24 - Movements Monthly"
		'
		'Command55
		'
		Me.Command55.Text = "Summaries Certifications F 24"
		'
		'Command56
		'
		Me.Command56.Text = "F 24 Monthly Summary"
		'
		'Command57
		'
		Me.Command57.Text = "Projects by State"
		'
		'Command58
		'
		Me.Command58.Text = "F 24"
		'
		'Command6
		'
		Me.Command6.Text = "Projects by starting year"
		'
		'Command62
		'
		Me.Command62.Text = "Branch"
		'
		'Command63
		'
		Me.Command63.Text = "Expatriates by Project"
		'
		'Command64
		'
		Me.Command64.Text = "Expatriates by Branch"
		'
		'Command65
		'
		Me.Command65.Text = "Local Staff by Project"
		'
		'Command66
		'
		Me.Command66.Text = "Local Staff by competence branch"
		'
		'Command67
		'
		Me.Command67.Text = "Abstract by Branch"
		'
		'Command68
		'
		Me.Command68.Text = "Summary by Project"
		'
		'Command69
		'
		Me.Command69.Text = "Summary by Year"
		'
		'Command70
		'
		Me.Command70.Text = "Branch - Staff"
		'
		'Command71
		'
		Me.Command71.Text = "Month Project"
		'
		'Command72
		'
		Me.Command72.Text = "Revenues Badge"
		'
		'Command73
		'
		Me.Command73.Text = "Branch"
		'
		'Command74
		'
		Me.Command74.Text = "Month and Competence Branch"
		'
		'Command75
		'
		Me.Command75.Text = "Badge"
		'
		'Command76
		'
		Me.Command76.Text = "Badge - Kind Selection"
		'
		'Command77
		'
		Me.Command77.Text = "Abstract by Branch"
		'
		'Command78
		'
		Me.Command78.Text = "Summary by Project"
		'
		'Command79
		'
		Me.Command79.Text = "Summary"
		'
		'Command80
		'
		Me.Command80.Text = "Revenues Badge - Summary"
		'
		'Command81
		'
		Me.Command81.Text = "Partial Revenues Badge"
		'
		'Command82
		'
		Me.Command82.Text = "Stored Procedures"
		'
		'Label21
		'
		Me.Label21.Text = "Reports"
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Text = "Basic Tables"
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Text = "BK and accounting"
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Text = "Payslip and Badges"
		'
		'_SSTab1_TabPage3
		'
		Me._SSTab1_TabPage3.Text = "Operations in  Curr"
		'
		'_SSTab1_TabPage4
		'
		Me._SSTab1_TabPage4.Text = "Projects"
		'
		'_SSTab1_TabPage6
		'
		Me._SSTab1_TabPage6.Text = "Certifications - F 24"
		'
		'_SSTab2_TabPage0
		'
		Me._SSTab2_TabPage0.Text = "Payslipl - Expenditures"
		'
		'_SSTab2_TabPage1
		'
		Me._SSTab2_TabPage1.Text = "Payslip - Summaries"
		'
		'_SSTab2_TabPage2
		'
		Me._SSTab2_TabPage2.Text = "Costs Badge"
		'
		'_SSTab2_TabPage3
		'
		Me._SSTab2_TabPage3.Text = "Revenues Badge"
		'
		'Avvio_stampe
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(832, 463)
		Me.Controls.Add(Me.Command82)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.Command27)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(19, 23)
		Me.MaximizeBox = false
		Me.Name = "Avvio_stampe"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.SSTab1.ResumeLayout(false)
		Me._SSTab1_TabPage0.ResumeLayout(false)
		Me._SSTab1_TabPage1.ResumeLayout(false)
		Me._SSTab1_TabPage2.ResumeLayout(false)
		Me.SSTab2.ResumeLayout(false)
		Me._SSTab2_TabPage0.ResumeLayout(false)
		Me._SSTab2_TabPage1.ResumeLayout(false)
		Me._SSTab2_TabPage2.ResumeLayout(false)
		Me._SSTab2_TabPage3.ResumeLayout(false)
		Me._SSTab1_TabPage3.ResumeLayout(false)
		Me._SSTab1_TabPage4.ResumeLayout(false)
		Me._SSTab1_TabPage6.ResumeLayout(false)
		Me.ResumeLayout(false)

End Sub
#End Region

End Class
