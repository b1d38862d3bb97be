Partial Friend Class I_Contratto
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_Contratto))
		ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Contratto = New System.Windows.Forms.TextBox
		Data = New System.Windows.Forms.TextBox
		Command4 = New System.Windows.Forms.Button
		Command1 = New System.Windows.Forms.Button
		ContributoEf = New System.Windows.Forms.TextBox
		ContributoCP = New System.Windows.Forms.TextBox
		ContributoONG = New System.Windows.Forms.TextBox
		ContributoAL = New System.Windows.Forms.TextBox
		ContributoOngV = New System.Windows.Forms.TextBox
		Data4 = New System.Windows.Forms.ComboBox
		Data6 = New System.Windows.Forms.ComboBox
		Data9 = New System.Windows.Forms.ComboBox
		Data12 = New System.Windows.Forms.ComboBox
		Data13 = New System.Windows.Forms.ComboBox
		Data11 = New System.Windows.Forms.ComboBox
		Data7 = New System.Windows.Forms.ComboBox
		Data10 = New System.Windows.Forms.ComboBox
		DataCombo3 = New System.Windows.Forms.ComboBox
		Data2 = New System.Windows.Forms.ComboBox
		Data1 = New System.Windows.Forms.ComboBox
		Data3 = New System.Windows.Forms.ComboBox
		Data5 = New System.Windows.Forms.ComboBox
		Data8 = New System.Windows.Forms.ComboBox
		DcProgetto = New System.Windows.Forms.ComboBox
		ComboSedeAmm = New System.Windows.Forms.ComboBox
		ComboSede = New System.Windows.Forms.ComboBox
		Label5 = New System.Windows.Forms.Label
		Label1 = New System.Windows.Forms.Label
		Label6 = New System.Windows.Forms.Label
		Label23 = New System.Windows.Forms.Label
		Label22 = New System.Windows.Forms.Label
		Label2 = New System.Windows.Forms.Label
		Label3 = New System.Windows.Forms.Label
		Label11 = New System.Windows.Forms.Label
		Label4 = New System.Windows.Forms.Label
		Label8 = New System.Windows.Forms.Label
		Label21 = New System.Windows.Forms.Label
		Label9 = New System.Windows.Forms.Label
		Label16 = New System.Windows.Forms.Label
		Label17 = New System.Windows.Forms.Label
		Label7 = New System.Windows.Forms.Label
		Label12 = New System.Windows.Forms.Label
		Description = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		'
		'Contratto
		'
		Contratto.AcceptsReturn = True
		Contratto.BackColor = System.Drawing.Color.White
		Contratto.Cursor = System.Windows.Forms.Cursors.IBeam
		Contratto.ForeColor = System.Drawing.SystemColors.WindowText
		Contratto.Location = New System.Drawing.Point(340, 93)
		Contratto.Margin = New System.Windows.Forms.Padding(4)
		Contratto.MaxLength = 0
		Contratto.Name = "Contratto"
		Contratto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Contratto.Size = New System.Drawing.Size(128, 20)
		Contratto.TabIndex = 6
		Contratto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Data
		'
		Data.AcceptsReturn = True
		Data.BackColor = System.Drawing.SystemColors.Window
		Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Data.ForeColor = System.Drawing.SystemColors.WindowText
		Data.Location = New System.Drawing.Point(100, 65)
		Data.Margin = New System.Windows.Forms.Padding(4)
		Data.MaxLength = 0
		Data.Name = "Data"
		Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Data.Size = New System.Drawing.Size(85, 20)
		Data.TabIndex = 3
		'
		'Command4
		'
		Command4.BackColor = System.Drawing.SystemColors.Control
		Command4.Cursor = System.Windows.Forms.Cursors.Default
		Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Command4.Location = New System.Drawing.Point(905, 381)
		Command4.Margin = New System.Windows.Forms.Padding(4)
		Command4.Name = "Command4"
		Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Command4.Size = New System.Drawing.Size(136, 60)
		Command4.TabIndex = 33
		Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Command4.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Command1.BackColor = System.Drawing.SystemColors.Control
		Command1.Cursor = System.Windows.Forms.Cursors.Default
		Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Command1.Location = New System.Drawing.Point(769, 381)
		Command1.Margin = New System.Windows.Forms.Padding(4)
		Command1.Name = "Command1"
		Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Command1.Size = New System.Drawing.Size(136, 60)
		Command1.TabIndex = 24
		Command1.TabStop = False
		Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Command1.UseVisualStyleBackColor = False
		'
		'ContributoEf
		'
		ContributoEf.AcceptsReturn = True
		ContributoEf.BackColor = System.Drawing.Color.White
		ContributoEf.Cursor = System.Windows.Forms.Cursors.IBeam
		ContributoEf.ForeColor = System.Drawing.SystemColors.WindowText
		ContributoEf.Location = New System.Drawing.Point(929, 145)
		ContributoEf.Margin = New System.Windows.Forms.Padding(4)
		ContributoEf.MaxLength = 0
		ContributoEf.Name = "ContributoEf"
		ContributoEf.RightToLeft = System.Windows.Forms.RightToLeft.No
		ContributoEf.Size = New System.Drawing.Size(111, 20)
		ContributoEf.TabIndex = 10
		ContributoEf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ContributoCP
		'
		ContributoCP.AcceptsReturn = True
		ContributoCP.BackColor = System.Drawing.Color.White
		ContributoCP.Cursor = System.Windows.Forms.Cursors.IBeam
		ContributoCP.ForeColor = System.Drawing.SystemColors.WindowText
		ContributoCP.Location = New System.Drawing.Point(928, 194)
		ContributoCP.Margin = New System.Windows.Forms.Padding(4)
		ContributoCP.MaxLength = 0
		ContributoCP.Name = "ContributoCP"
		ContributoCP.RightToLeft = System.Windows.Forms.RightToLeft.No
		ContributoCP.Size = New System.Drawing.Size(111, 20)
		ContributoCP.TabIndex = 14
		ContributoCP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ContributoONG
		'
		ContributoONG.AcceptsReturn = True
		ContributoONG.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
		ContributoONG.Cursor = System.Windows.Forms.Cursors.IBeam
		ContributoONG.ForeColor = System.Drawing.SystemColors.WindowText
		ContributoONG.Location = New System.Drawing.Point(926, 341)
		ContributoONG.Margin = New System.Windows.Forms.Padding(4)
		ContributoONG.MaxLength = 0
		ContributoONG.Name = "ContributoONG"
		ContributoONG.ReadOnly = True
		ContributoONG.RightToLeft = System.Windows.Forms.RightToLeft.No
		ContributoONG.Size = New System.Drawing.Size(111, 20)
		ContributoONG.TabIndex = 26
		ContributoONG.TabStop = False
		ContributoONG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ContributoAL
		'
		ContributoAL.AcceptsReturn = True
		ContributoAL.BackColor = System.Drawing.Color.White
		ContributoAL.Cursor = System.Windows.Forms.Cursors.IBeam
		ContributoAL.ForeColor = System.Drawing.SystemColors.WindowText
		ContributoAL.Location = New System.Drawing.Point(928, 243)
		ContributoAL.Margin = New System.Windows.Forms.Padding(4)
		ContributoAL.MaxLength = 0
		ContributoAL.Name = "ContributoAL"
		ContributoAL.RightToLeft = System.Windows.Forms.RightToLeft.No
		ContributoAL.Size = New System.Drawing.Size(111, 20)
		ContributoAL.TabIndex = 18
		ContributoAL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ContributoOngV
		'
		ContributoOngV.AcceptsReturn = True
		ContributoOngV.BackColor = System.Drawing.Color.White
		ContributoOngV.Cursor = System.Windows.Forms.Cursors.IBeam
		ContributoOngV.ForeColor = System.Drawing.SystemColors.WindowText
		ContributoOngV.Location = New System.Drawing.Point(926, 292)
		ContributoOngV.Margin = New System.Windows.Forms.Padding(4)
		ContributoOngV.MaxLength = 0
		ContributoOngV.Name = "ContributoOngV"
		ContributoOngV.RightToLeft = System.Windows.Forms.RightToLeft.No
		ContributoOngV.Size = New System.Drawing.Size(111, 20)
		ContributoOngV.TabIndex = 21
		ContributoOngV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Data4
		'
		Data4.FormattingEnabled = True
		Data4.Location = New System.Drawing.Point(4, 193)
		Data4.Margin = New System.Windows.Forms.Padding(4)
		Data4.Name = "Data4"
		Data4.Size = New System.Drawing.Size(326, 21)
		Data4.TabIndex = 11
		'
		'Data6
		'
		Data6.FormattingEnabled = True
		Data6.Location = New System.Drawing.Point(594, 193)
		Data6.Margin = New System.Windows.Forms.Padding(4)
		Data6.Name = "Data6"
		Data6.Size = New System.Drawing.Size(326, 21)
		Data6.TabIndex = 13
		'
		'Data9
		'
		Data9.FormattingEnabled = True
		Data9.Location = New System.Drawing.Point(594, 242)
		Data9.Margin = New System.Windows.Forms.Padding(4)
		Data9.Name = "Data9"
		Data9.Size = New System.Drawing.Size(326, 21)
		Data9.TabIndex = 17
		'
		'Data12
		'
		Data12.FormattingEnabled = True
		Data12.Location = New System.Drawing.Point(2, 340)
		Data12.Margin = New System.Windows.Forms.Padding(4)
		Data12.Name = "Data12"
		Data12.Size = New System.Drawing.Size(326, 21)
		Data12.TabIndex = 22
		'
		'Data13
		'
		Data13.FormattingEnabled = True
		Data13.Location = New System.Drawing.Point(592, 340)
		Data13.Margin = New System.Windows.Forms.Padding(4)
		Data13.Name = "Data13"
		Data13.Size = New System.Drawing.Size(326, 21)
		Data13.TabIndex = 23
		'
		'Data11
		'
		Data11.FormattingEnabled = True
		Data11.Location = New System.Drawing.Point(592, 291)
		Data11.Margin = New System.Windows.Forms.Padding(4)
		Data11.Name = "Data11"
		Data11.Size = New System.Drawing.Size(326, 21)
		Data11.TabIndex = 20
		'
		'Data7
		'
		Data7.FormattingEnabled = True
		Data7.Location = New System.Drawing.Point(4, 242)
		Data7.Margin = New System.Windows.Forms.Padding(4)
		Data7.Name = "Data7"
		Data7.Size = New System.Drawing.Size(326, 21)
		Data7.TabIndex = 15
		'
		'Data10
		'
		Data10.FormattingEnabled = True
		Data10.Location = New System.Drawing.Point(2, 291)
		Data10.Margin = New System.Windows.Forms.Padding(4)
		Data10.Name = "Data10"
		Data10.Size = New System.Drawing.Size(326, 21)
		Data10.TabIndex = 19
		'
		'DataCombo3
		'
		DataCombo3.FormattingEnabled = True
		DataCombo3.Location = New System.Drawing.Point(99, 93)
		DataCombo3.Margin = New System.Windows.Forms.Padding(4)
		DataCombo3.Name = "DataCombo3"
		DataCombo3.Size = New System.Drawing.Size(73, 21)
		DataCombo3.TabIndex = 5
		'
		'Data2
		'
		Data2.FormattingEnabled = True
		Data2.Location = New System.Drawing.Point(333, 144)
		Data2.Margin = New System.Windows.Forms.Padding(4)
		Data2.Name = "Data2"
		Data2.Size = New System.Drawing.Size(254, 21)
		Data2.TabIndex = 8
		'
		'Data1
		'
		Data1.FormattingEnabled = True
		Data1.Location = New System.Drawing.Point(5, 144)
		Data1.Margin = New System.Windows.Forms.Padding(4)
		Data1.Name = "Data1"
		Data1.Size = New System.Drawing.Size(326, 21)
		Data1.TabIndex = 7
		'
		'Data3
		'
		Data3.FormattingEnabled = True
		Data3.Location = New System.Drawing.Point(595, 144)
		Data3.Margin = New System.Windows.Forms.Padding(4)
		Data3.Name = "Data3"
		Data3.Size = New System.Drawing.Size(326, 21)
		Data3.TabIndex = 9
		'
		'Data5
		'
		Data5.FormattingEnabled = True
		Data5.Location = New System.Drawing.Point(332, 193)
		Data5.Margin = New System.Windows.Forms.Padding(4)
		Data5.Name = "Data5"
		Data5.Size = New System.Drawing.Size(254, 21)
		Data5.TabIndex = 12
		'
		'Data8
		'
		Data8.FormattingEnabled = True
		Data8.Location = New System.Drawing.Point(332, 242)
		Data8.Margin = New System.Windows.Forms.Padding(4)
		Data8.Name = "Data8"
		Data8.Size = New System.Drawing.Size(254, 21)
		Data8.TabIndex = 16
		'
		'DcProgetto
		'
		DcProgetto.FormattingEnabled = True
		DcProgetto.Location = New System.Drawing.Point(100, 39)
		DcProgetto.Margin = New System.Windows.Forms.Padding(4)
		DcProgetto.Name = "DcProgetto"
		DcProgetto.Size = New System.Drawing.Size(385, 21)
		DcProgetto.TabIndex = 0
		'
		'ComboSedeAmm
		'
		ComboSedeAmm.FormattingEnabled = True
		ComboSedeAmm.Location = New System.Drawing.Point(843, 39)
		ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
		ComboSedeAmm.Name = "ComboSedeAmm"
		ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
		ComboSedeAmm.TabIndex = 2
		'
		'ComboSede
		'
		ComboSede.FormattingEnabled = True
		ComboSede.Location = New System.Drawing.Point(585, 39)
		ComboSede.Margin = New System.Windows.Forms.Padding(4)
		ComboSede.Name = "ComboSede"
		ComboSede.Size = New System.Drawing.Size(153, 21)
		ComboSede.TabIndex = 1
		'
		'Label5
		'
		Label5.BackColor = System.Drawing.SystemColors.Control
		Label5.Cursor = System.Windows.Forms.Cursors.Default
		Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label5.Location = New System.Drawing.Point(333, 125)
		Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label5.Name = "Label5"
		Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label5.Size = New System.Drawing.Size(129, 15)
		Label5.TabIndex = 41
		Label5.Text = "Donor"
		Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label1
		'
		Label1.BackColor = System.Drawing.SystemColors.Control
		Label1.Cursor = System.Windows.Forms.Cursors.Default
		Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label1.Location = New System.Drawing.Point(3, 42)
		Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label1.Name = "Label1"
		Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label1.Size = New System.Drawing.Size(97, 15)
		Label1.TabIndex = 40
		Label1.Text = "Project"
		Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label6
		'
		Label6.BackColor = System.Drawing.SystemColors.Control
		Label6.Cursor = System.Windows.Forms.Cursors.Default
		Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label6.Location = New System.Drawing.Point(214, 96)
		Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label6.Name = "Label6"
		Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label6.Size = New System.Drawing.Size(129, 15)
		Label6.TabIndex = 39
		Label6.Text = "Total Project"
		Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label23
		'
		Label23.BackColor = System.Drawing.SystemColors.Control
		Label23.Cursor = System.Windows.Forms.Cursors.Default
		Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label23.Location = New System.Drawing.Point(738, 42)
		Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label23.Name = "Label23"
		Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label23.Size = New System.Drawing.Size(97, 15)
		Label23.TabIndex = 38
		Label23.Text = "Field"
		Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label22
		'
		Label22.BackColor = System.Drawing.SystemColors.Control
		Label22.Cursor = System.Windows.Forms.Cursors.Default
		Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label22.Location = New System.Drawing.Point(488, 42)
		Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label22.Name = "Label22"
		Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label22.Size = New System.Drawing.Size(97, 15)
		Label22.TabIndex = 37
		Label22.Text = "Branch"
		Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label2
		'
		Label2.BackColor = System.Drawing.SystemColors.Control
		Label2.Cursor = System.Windows.Forms.Cursors.Default
		Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label2.Location = New System.Drawing.Point(3, 68)
		Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label2.Name = "Label2"
		Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label2.Size = New System.Drawing.Size(44, 15)
		Label2.TabIndex = 36
		Label2.Text = "Date"
		Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label3
		'
		Label3.BackColor = System.Drawing.SystemColors.Control
		Label3.Cursor = System.Windows.Forms.Cursors.Default
		Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label3.Location = New System.Drawing.Point(4, 96)
		Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label3.Name = "Label3"
		Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label3.Size = New System.Drawing.Size(97, 15)
		Label3.TabIndex = 35
		Label3.Text = "Currency"
		Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label11
		'
		Label11.BackColor = System.Drawing.SystemColors.Control
		Label11.Cursor = System.Windows.Forms.Cursors.Default
		Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label11.Location = New System.Drawing.Point(193, 68)
		Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label11.Name = "Label11"
		Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label11.Size = New System.Drawing.Size(81, 15)
		Label11.TabIndex = 34
		Label11.Text = "Description"
		Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label4
		'
		Label4.BackColor = System.Drawing.SystemColors.Control
		Label4.Cursor = System.Windows.Forms.Cursors.Default
		Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label4.Location = New System.Drawing.Point(5, 125)
		Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label4.Name = "Label4"
		Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label4.Size = New System.Drawing.Size(44, 15)
		Label4.TabIndex = 32
		Label4.Text = "Debit"
		Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label8
		'
		Label8.BackColor = System.Drawing.SystemColors.Control
		Label8.Cursor = System.Windows.Forms.Cursors.Default
		Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label8.Location = New System.Drawing.Point(595, 125)
		Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label8.Name = "Label8"
		Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label8.Size = New System.Drawing.Size(79, 15)
		Label8.TabIndex = 31
		Label8.Text = "Credit"
		Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label21
		'
		Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Label21.Cursor = System.Windows.Forms.Cursors.Default
		Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Label21.ForeColor = System.Drawing.Color.White
		Label21.Location = New System.Drawing.Point(-133, 0)
		Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label21.Name = "Label21"
		Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label21.Size = New System.Drawing.Size(1310, 31)
		Label21.TabIndex = 25
		Label21.Text = "Contract Donor"
		Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Label9.BackColor = System.Drawing.SystemColors.Control
		Label9.Cursor = System.Windows.Forms.Cursors.Default
		Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label9.Location = New System.Drawing.Point(4, 221)
		Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label9.Name = "Label9"
		Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label9.Size = New System.Drawing.Size(129, 15)
		Label9.TabIndex = 42
		Label9.Text = "Other Partners"
		Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label16
		'
		Label16.BackColor = System.Drawing.SystemColors.Control
		Label16.Cursor = System.Windows.Forms.Cursors.Default
		Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label16.Location = New System.Drawing.Point(4, 319)
		Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label16.Name = "Label16"
		Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label16.Size = New System.Drawing.Size(129, 15)
		Label16.TabIndex = 29
		Label16.Text = "NGO Cash"
		Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label17
		'
		Label17.BackColor = System.Drawing.SystemColors.Control
		Label17.Cursor = System.Windows.Forms.Cursors.Default
		Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label17.Location = New System.Drawing.Point(4, 172)
		Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label17.Name = "Label17"
		Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label17.Size = New System.Drawing.Size(129, 15)
		Label17.TabIndex = 30
		Label17.Text = "Local Partner"
		Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label7
		'
		Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Label7.Cursor = System.Windows.Forms.Cursors.Default
		Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label7.Location = New System.Drawing.Point(4, 319)
		Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label7.Name = "Label7"
		Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label7.Size = New System.Drawing.Size(129, 15)
		Label7.TabIndex = 28
		Label7.Text = "Donor"
		'
		'Label12
		'
		Label12.BackColor = System.Drawing.SystemColors.Control
		Label12.Cursor = System.Windows.Forms.Cursors.Default
		Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Label12.Location = New System.Drawing.Point(2, 270)
		Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Label12.Name = "Label12"
		Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label12.Size = New System.Drawing.Size(129, 15)
		Label12.TabIndex = 27
		Label12.Text = "NGO in kind"
		Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Description
		'
		Description.AcceptsReturn = True
		Description.BackColor = System.Drawing.SystemColors.Window
		Description.Cursor = System.Windows.Forms.Cursors.IBeam
		Description.ForeColor = System.Drawing.SystemColors.WindowText
		Description.Location = New System.Drawing.Point(282, 65)
		Description.Margin = New System.Windows.Forms.Padding(4)
		Description.MaxLength = 60
		Description.Name = "Description"
		Description.RightToLeft = System.Windows.Forms.RightToLeft.No
		Description.Size = New System.Drawing.Size(525, 20)
		Description.TabIndex = 43
		'
		'I_Contratto
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1044, 449)
		Me.Controls.Add(Description)
		Me.Controls.Add(Contratto)
		Me.Controls.Add(Data)
		Me.Controls.Add(Command4)
		Me.Controls.Add(Command1)
		Me.Controls.Add(ContributoEf)
		Me.Controls.Add(ContributoCP)
		Me.Controls.Add(ContributoONG)
		Me.Controls.Add(ContributoAL)
		Me.Controls.Add(ContributoOngV)
		Me.Controls.Add(Data4)
		Me.Controls.Add(Data6)
		Me.Controls.Add(Data9)
		Me.Controls.Add(Data12)
		Me.Controls.Add(Data13)
		Me.Controls.Add(Data11)
		Me.Controls.Add(Data7)
		Me.Controls.Add(Data10)
		Me.Controls.Add(DataCombo3)
		Me.Controls.Add(Data2)
		Me.Controls.Add(Data1)
		Me.Controls.Add(Data3)
		Me.Controls.Add(Data5)
		Me.Controls.Add(Data8)
		Me.Controls.Add(DcProgetto)
		Me.Controls.Add(ComboSedeAmm)
		Me.Controls.Add(ComboSede)
		Me.Controls.Add(Label5)
		Me.Controls.Add(Label1)
		Me.Controls.Add(Label6)
		Me.Controls.Add(Label23)
		Me.Controls.Add(Label22)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label3)
		Me.Controls.Add(Label11)
		Me.Controls.Add(Label4)
		Me.Controls.Add(Label8)
		Me.Controls.Add(Label21)
		Me.Controls.Add(Label9)
		Me.Controls.Add(Label16)
		Me.Controls.Add(Label17)
		Me.Controls.Add(Label7)
		Me.Controls.Add(Label12)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "I_Contratto"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents Description As System.Windows.Forms.TextBox
#End Region 
End Class
