Partial Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraPAtrimonialiaOng))

        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ButCPO11 = New System.Windows.Forms.Button
        Me.ButCPO12 = New System.Windows.Forms.Button
        Me.ButCPO9 = New System.Windows.Forms.Button
        Me.ButCPO8 = New System.Windows.Forms.Button
        Me.ButCPO10 = New System.Windows.Forms.Button
        Me.ButCPO7 = New System.Windows.Forms.Button
        Me.ButCPO6 = New System.Windows.Forms.Button
        Me.ButCPO3 = New System.Windows.Forms.Button
        Me.ButCPO4 = New System.Windows.Forms.Button
        Me.ComboLingua = New System.Windows.Forms.ComboBox
        Me.Check2CPO = New System.Windows.Forms.CheckBox
        Me.Command4 = New System.Windows.Forms.Button
        Me.ButCPO2 = New System.Windows.Forms.Button
        Me.BalanceCPO = New System.Windows.Forms.TextBox
        Me.SaldoCPO = New System.Windows.Forms.TextBox
        Me.TDareCPO = New System.Windows.Forms.TextBox
        Me.TAvereCPO = New System.Windows.Forms.TextBox
        Me.DescrizioneCPO = New System.Windows.Forms.TextBox
        Me.DataReg = New System.Windows.Forms.TextBox
        Me.DataFine = New System.Windows.Forms.TextBox
        Me.Nr_RecordTCPO = New System.Windows.Forms.TextBox
		Me.righe = New System.Data.DataTable
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.DcProgettoL = New System.Windows.Forms.ComboBox
		Me.DCSede = New System.Windows.Forms.ComboBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.DataGridCPO = New System.Windows.Forms.DataGridView
		Me.Label12 = New System.Windows.Forms.Label
		Me.TextBox1CPO = New System.Windows.Forms.TextBox
		Me.ButCPO1 = New System.Windows.Forms.Button
		CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGridCPO, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ToolTip1
		'
		'
		'ButCPO11
		'
        Me.ButCPO11.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO11.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO11.Image = CType(resources.GetObject("ButCPO11.Image"), System.Drawing.Image)
        Me.ButCPO11.Location = New System.Drawing.Point(919, 124)
        Me.ButCPO11.Name = "ButCPO11"
        Me.ButCPO11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO11.Size = New System.Drawing.Size(97, 49)
        Me.ButCPO11.TabIndex = 36
        Me.ButCPO11.TabStop = False
        Me.ButCPO11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ButCPO11, "G/C a Euro riunendo nella sede di competenza il field")
        Me.ButCPO11.UseVisualStyleBackColor = False
        '
        'ButCPO12
        '
        Me.ButCPO12.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO12.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO12.Image = CType(resources.GetObject("ButCPO12.Image"), System.Drawing.Image)
        Me.ButCPO12.Location = New System.Drawing.Point(1017, 124)
        Me.ButCPO12.Name = "ButCPO12"
        Me.ButCPO12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO12.Size = New System.Drawing.Size(97, 49)
        Me.ButCPO12.TabIndex = 35
        Me.ButCPO12.TabStop = False
        Me.ButCPO12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ButCPO12, "G/C  conserva progetto e sede di competenza, estingue il field")
        Me.ButCPO12.UseVisualStyleBackColor = False
        '
        'ButCPO9
        '
        Me.ButCPO9.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO9.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO9.Location = New System.Drawing.Point(478, 124)
        Me.ButCPO9.Name = "ButCPO9"
        Me.ButCPO9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO9.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO9.TabIndex = 29
        Me.ButCPO9.TabStop = False
        Me.ButCPO9.Text = "Closing Pay/Receivebles v NGO"
        Me.ToolTip1.SetToolTip(Me.ButCPO9, "Giroconta  Crediti / Debiti ")
        Me.ButCPO9.UseVisualStyleBackColor = False
        '
        'ButCPO8
        '
        Me.ButCPO8.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO8.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO8.Image = CType(resources.GetObject("ButCPO8.Image"), System.Drawing.Image)
        Me.ButCPO8.Location = New System.Drawing.Point(742, 124)
        Me.ButCPO8.Name = "ButCPO8"
        Me.ButCPO8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO8.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO8.TabIndex = 26
        Me.ButCPO8.TabStop = False
        Me.ButCPO8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ButCPO8, "G/C a ong riunendo nella sede di competenza il field")
        Me.ButCPO8.UseVisualStyleBackColor = False
        '
        'ButCPO10
        '
        Me.ButCPO10.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO10.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO10.Image = CType(resources.GetObject("ButCPO10.Image"), System.Drawing.Image)
        Me.ButCPO10.Location = New System.Drawing.Point(830, 124)
        Me.ButCPO10.Name = "ButCPO10"
        Me.ButCPO10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO10.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO10.TabIndex = 25
        Me.ButCPO10.TabStop = False
        Me.ButCPO10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ButCPO10, "G/C a ong ma conserva sedi di competenza e field")
        Me.ButCPO10.UseVisualStyleBackColor = False
        '
        'ButCPO7
        '
        Me.ButCPO7.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO7.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO7.Image = CType(resources.GetObject("ButCPO7.Image"), System.Drawing.Image)
        Me.ButCPO7.Location = New System.Drawing.Point(654, 124)
        Me.ButCPO7.Name = "ButCPO7"
        Me.ButCPO7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO7.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO7.TabIndex = 24
        Me.ButCPO7.TabStop = False
        Me.ButCPO7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ButCPO7, "Giriconta a ONG cambiando la  sede principale ed il field")
        Me.ButCPO7.UseVisualStyleBackColor = False
        '
        'ButCPO6
        '
        Me.ButCPO6.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO6.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO6.Image = CType(resources.GetObject("ButCPO6.Image"), System.Drawing.Image)
        Me.ButCPO6.Location = New System.Drawing.Point(566, 124)
        Me.ButCPO6.Name = "ButCPO6"
        Me.ButCPO6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO6.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO6.TabIndex = 23
        Me.ButCPO6.TabStop = False
        Me.ButCPO6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.ButCPO6, "Giroconta a ONG converte in Euro cambiando sede principale e field")
        Me.ButCPO6.UseVisualStyleBackColor = False
        '
        'ButCPO3
        '
        Me.ButCPO3.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO3.Location = New System.Drawing.Point(302, 124)
        Me.ButCPO3.Name = "ButCPO3"
        Me.ButCPO3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO3.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO3.TabIndex = 22
        Me.ButCPO3.TabStop = False
        Me.ButCPO3.Text = "Closing Funds Transf."
        Me.ToolTip1.SetToolTip(Me.ButCPO3, "Giroconta  Valute disp. a  F.di assegnati")
        Me.ButCPO3.UseVisualStyleBackColor = False
        '
        'ButCPO4
        '
        Me.ButCPO4.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO4.Location = New System.Drawing.Point(390, 124)
        Me.ButCPO4.Name = "ButCPO4"
        Me.ButCPO4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO4.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO4.TabIndex = 21
        Me.ButCPO4.TabStop = False
        Me.ButCPO4.Text = "Divert Temporary Account"
        Me.ToolTip1.SetToolTip(Me.ButCPO4, "Giroconta  C. Transitorio nel Conto Economico per estinguerli in bilancio")
        Me.ButCPO4.UseVisualStyleBackColor = False
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 0)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
        Me.ComboLingua.TabIndex = 34
        Me.ComboLingua.Text = "IT"
        '
        'Check2CPO
        '
        Me.Check2CPO.BackColor = System.Drawing.SystemColors.Control
        Me.Check2CPO.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2CPO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2CPO.Location = New System.Drawing.Point(589, 63)
        Me.Check2CPO.Name = "Check2CPO"
        Me.Check2CPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2CPO.Size = New System.Drawing.Size(15, 15)
        Me.Check2CPO.TabIndex = 32
        Me.Check2CPO.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1116, 124)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(87, 49)
        Me.Command4.TabIndex = 28
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'ButCPO2
        '
        Me.ButCPO2.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO2.Image = CType(resources.GetObject("ButCPO2.Image"), System.Drawing.Image)
        Me.ButCPO2.Location = New System.Drawing.Point(214, 124)
        Me.ButCPO2.Name = "ButCPO2"
        Me.ButCPO2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO2.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO2.TabIndex = 27
        Me.ButCPO2.TabStop = False
        Me.ButCPO2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButCPO2.UseVisualStyleBackColor = False
        '
        'BalanceCPO
        '
        Me.BalanceCPO.AcceptsReturn = True
        Me.BalanceCPO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BalanceCPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BalanceCPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BalanceCPO.Location = New System.Drawing.Point(319, 99)
        Me.BalanceCPO.MaxLength = 0
        Me.BalanceCPO.Name = "BalanceCPO"
        Me.BalanceCPO.ReadOnly = True
        Me.BalanceCPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BalanceCPO.Size = New System.Drawing.Size(97, 20)
        Me.BalanceCPO.TabIndex = 18
        Me.BalanceCPO.TabStop = False
        Me.BalanceCPO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoCPO
        '
        Me.SaldoCPO.AcceptsReturn = True
        Me.SaldoCPO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoCPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoCPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoCPO.Location = New System.Drawing.Point(215, 99)
        Me.SaldoCPO.MaxLength = 0
        Me.SaldoCPO.Name = "SaldoCPO"
        Me.SaldoCPO.ReadOnly = True
        Me.SaldoCPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoCPO.Size = New System.Drawing.Size(97, 20)
        Me.SaldoCPO.TabIndex = 16
        Me.SaldoCPO.TabStop = False
        Me.SaldoCPO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TDareCPO
        '
        Me.TDareCPO.AcceptsReturn = True
        Me.TDareCPO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TDareCPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TDareCPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TDareCPO.Location = New System.Drawing.Point(7, 99)
        Me.TDareCPO.MaxLength = 0
        Me.TDareCPO.Name = "TDareCPO"
        Me.TDareCPO.ReadOnly = True
        Me.TDareCPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TDareCPO.Size = New System.Drawing.Size(97, 20)
        Me.TDareCPO.TabIndex = 14
        Me.TDareCPO.TabStop = False
        Me.TDareCPO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TAvereCPO
        '
        Me.TAvereCPO.AcceptsReturn = True
        Me.TAvereCPO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TAvereCPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TAvereCPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TAvereCPO.Location = New System.Drawing.Point(113, 99)
        Me.TAvereCPO.MaxLength = 0
        Me.TAvereCPO.Name = "TAvereCPO"
        Me.TAvereCPO.ReadOnly = True
        Me.TAvereCPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TAvereCPO.Size = New System.Drawing.Size(97, 20)
        Me.TAvereCPO.TabIndex = 12
        Me.TAvereCPO.TabStop = False
        Me.TAvereCPO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescrizioneCPO
        '
        Me.DescrizioneCPO.AcceptsReturn = True
        Me.DescrizioneCPO.BackColor = System.Drawing.Color.White
        Me.DescrizioneCPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizioneCPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizioneCPO.Location = New System.Drawing.Point(89, 60)
        Me.DescrizioneCPO.MaxLength = 60
        Me.DescrizioneCPO.Name = "DescrizioneCPO"
        Me.DescrizioneCPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizioneCPO.Size = New System.Drawing.Size(281, 20)
        Me.DescrizioneCPO.TabIndex = 3
        Me.DescrizioneCPO.Text = "Closing Project"
        '
        'DataReg
        '
        Me.DataReg.AcceptsReturn = True
        Me.DataReg.BackColor = System.Drawing.SystemColors.Window
        Me.DataReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReg.Location = New System.Drawing.Point(863, 33)
        Me.DataReg.MaxLength = 0
        Me.DataReg.Name = "DataReg"
        Me.DataReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReg.Size = New System.Drawing.Size(70, 20)
        Me.DataReg.TabIndex = 2
        Me.DataReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.SystemColors.Window
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(671, 33)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(70, 20)
        Me.DataFine.TabIndex = 1
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Nr_RecordTCPO
        '
        Me.Nr_RecordTCPO.AcceptsReturn = True
        Me.Nr_RecordTCPO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nr_RecordTCPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nr_RecordTCPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nr_RecordTCPO.Location = New System.Drawing.Point(1110, 33)
        Me.Nr_RecordTCPO.MaxLength = 0
        Me.Nr_RecordTCPO.Name = "Nr_RecordTCPO"
        Me.Nr_RecordTCPO.ReadOnly = True
        Me.Nr_RecordTCPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nr_RecordTCPO.Size = New System.Drawing.Size(83, 20)
        Me.Nr_RecordTCPO.TabIndex = 6
        Me.Nr_RecordTCPO.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(422, 105)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(771, 9)
        Me.ProgressBar1.TabIndex = 10
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(89, 33)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(281, 21)
        Me.DcProgettoL.TabIndex = 0
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(462, 33)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(153, 21)
        Me.DCSede.TabIndex = 30
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(376, 63)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(194, 15)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Use P and L C/Account"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(388, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(65, 15)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Branch"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(319, 82)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(97, 15)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Resume"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(216, 82)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(97, 15)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Difference"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(7, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 15)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Total Debit"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(113, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 15)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Total Credit"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(2, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(98, 15)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Description"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(758, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(115, 15)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Record Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(621, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(41, 15)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(939, 36)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(169, 15)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Last Rcd. Number"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(2, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(81, 15)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Project"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1209, 28)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Divert Balances to HQ"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridCPO
        '
        Me.DataGridCPO.AllowUserToAddRows = False
        Me.DataGridCPO.AllowUserToDeleteRows = False
        Me.DataGridCPO.AllowUserToOrderColumns = True
        Me.DataGridCPO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridCPO.Location = New System.Drawing.Point(1, 179)
        Me.DataGridCPO.Name = "DataGridCPO"
        Me.DataGridCPO.RowHeadersWidth = 31
        Me.DataGridCPO.RowTemplate.Height = 18
        Me.DataGridCPO.Size = New System.Drawing.Size(1202, 547)
        Me.DataGridCPO.TabIndex = 123
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(664, 63)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(91, 15)
        Me.Label12.TabIndex = 125
        Me.Label12.Text = "Amount"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label12.Visible = False
        '
        'TextBox1CPO
        '
        Me.TextBox1CPO.AcceptsReturn = True
        Me.TextBox1CPO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TextBox1CPO.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1CPO.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1CPO.Location = New System.Drawing.Point(761, 60)
        Me.TextBox1CPO.MaxLength = 0
        Me.TextBox1CPO.Name = "TextBox1CPO"
        Me.TextBox1CPO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1CPO.Size = New System.Drawing.Size(127, 20)
        Me.TextBox1CPO.TabIndex = 124
        Me.TextBox1CPO.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TextBox1CPO.Visible = False
        '
        'ButCPO1
        '
        Me.ButCPO1.BackColor = System.Drawing.SystemColors.Control
        Me.ButCPO1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButCPO1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButCPO1.Image = CType(resources.GetObject("ButCPO1.Image"), System.Drawing.Image)
        Me.ButCPO1.Location = New System.Drawing.Point(123, 124)
        Me.ButCPO1.Name = "ButCPO1"
        Me.ButCPO1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCPO1.Size = New System.Drawing.Size(87, 49)
        Me.ButCPO1.TabIndex = 126
        Me.ButCPO1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButCPO1.UseVisualStyleBackColor = False
        '
        'ChiusuraPAtrimonialiaOng
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1205, 722)
        Me.Controls.Add(Me.ButCPO1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBox1CPO)
        Me.Controls.Add(Me.DataGridCPO)
        Me.Controls.Add(Me.ButCPO11)
        Me.Controls.Add(Me.ButCPO12)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Check2CPO)
        Me.Controls.Add(Me.ButCPO9)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.ButCPO2)
        Me.Controls.Add(Me.ButCPO8)
        Me.Controls.Add(Me.ButCPO10)
        Me.Controls.Add(Me.ButCPO7)
        Me.Controls.Add(Me.ButCPO6)
        Me.Controls.Add(Me.ButCPO3)
        Me.Controls.Add(Me.ButCPO4)
        Me.Controls.Add(Me.BalanceCPO)
        Me.Controls.Add(Me.SaldoCPO)
        Me.Controls.Add(Me.TDareCPO)
        Me.Controls.Add(Me.TAvereCPO)
        Me.Controls.Add(Me.DescrizioneCPO)
        Me.Controls.Add(Me.DataReg)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.Nr_RecordTCPO)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 84)
        Me.Name = "ChiusuraPAtrimonialiaOng"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCPO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
