Partial Class M_Partitadoppia_Ripartisci

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DcBItem = New System.Windows.Forms.ComboBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.S_budget = New System.Windows.Forms.TextBox()
        Me.Text2 = New System.Windows.Forms.TextBox()
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.frame5 = New System.Windows.Forms.GroupBox
		Me.Saldo1 = New System.Windows.Forms.TextBox
		Me.Data = New System.Windows.Forms.TextBox
		Me.Data_report = New System.Windows.Forms.TextBox
		Me.Importo = New System.Windows.Forms.TextBox
		Me.ComboSedeAmm = New System.Windows.Forms.ComboBox
		Me.ComboSede = New System.Windows.Forms.ComboBox
		Me.DcProgetto = New System.Windows.Forms.ComboBox
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label16 = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Description = New System.Windows.Forms.TextBox
		Me.DatareportOrigine = New System.Windows.Forms.TextBox
		Me.DataOrigine = New System.Windows.Forms.TextBox
		Me.AvereOrigine = New System.Windows.Forms.TextBox
		Me.DareOrigine = New System.Windows.Forms.TextBox
		Me.sedeAmmOriginale = New System.Windows.Forms.TextBox
		Me.ProgettoOrigine = New System.Windows.Forms.TextBox
		Me.SedeCompetenzaOrigine = New System.Windows.Forms.TextBox
		Me.BudgetItemOrigine = New System.Windows.Forms.TextBox
		Me.ValutaOrigine = New System.Windows.Forms.TextBox
		Me.PropOrigine = New System.Windows.Forms.TextBox
		Me.TotaleOriginale = New System.Windows.Forms.TextBox
		Me.Riga = New System.Windows.Forms.TextBox
		Me.Nrmov = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label23 = New System.Windows.Forms.Label
		Me.Label27 = New System.Windows.Forms.Label
		Me.Label26 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.Command14 = New System.Windows.Forms.Button
		Me.Command13 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.saldoeuro = New System.Windows.Forms.TextBox
		Me.avere = New System.Windows.Forms.TextBox
		Me.Dare = New System.Windows.Forms.TextBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.Label21 = New System.Windows.Forms.Label
		Me.frame5.SuspendLayout()
		Me.Frame3.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'frame5
		'
		Me.frame5.BackColor = System.Drawing.SystemColors.Control
		Me.frame5.Controls.Add(Me.Saldo1)
		Me.frame5.Controls.Add(Me.Data)
		Me.frame5.Controls.Add(Me.Data_report)
		Me.frame5.Controls.Add(Me.Importo)
		Me.frame5.Controls.Add(Me.ComboSedeAmm)
		Me.frame5.Controls.Add(Me.ComboSede)
		Me.frame5.Controls.Add(Me.DcProgetto)
		Me.frame5.Controls.Add(Me.Label24)
		Me.frame5.Controls.Add(Me.Label16)
		Me.frame5.Controls.Add(Me.Label15)
		Me.frame5.Controls.Add(Me.Label1)
		Me.frame5.Controls.Add(Me.Label2)
		Me.frame5.Controls.Add(Me.Label22)
		Me.frame5.Controls.Add(Me.Label13)
		Me.frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.frame5.Location = New System.Drawing.Point(3, 160)
		Me.frame5.Margin = New System.Windows.Forms.Padding(4)
		Me.frame5.Name = "frame5"
		Me.frame5.Padding = New System.Windows.Forms.Padding(0)
		Me.frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frame5.Size = New System.Drawing.Size(1132, 85)
		Me.frame5.TabIndex = 11
		Me.frame5.TabStop = False
		Me.frame5.Text = "Amount for the project"
		'
		'Saldo1
		'
		Me.Saldo1.AcceptsReturn = True
		Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Saldo1.Location = New System.Drawing.Point(648, 59)
		Me.Saldo1.Margin = New System.Windows.Forms.Padding(4)
		Me.Saldo1.MaxLength = 0
		Me.Saldo1.Name = "Saldo1"
		Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Saldo1.Size = New System.Drawing.Size(128, 20)
		Me.Saldo1.TabIndex = 30
		Me.Saldo1.TabStop = False
		Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Data
		'
		Me.Data.AcceptsReturn = True
		Me.Data.BackColor = System.Drawing.Color.White
		Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data.Location = New System.Drawing.Point(53, 59)
		Me.Data.Margin = New System.Windows.Forms.Padding(4)
		Me.Data.MaxLength = 0
		Me.Data.Name = "Data"
		Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data.Size = New System.Drawing.Size(96, 20)
		Me.Data.TabIndex = 7
		Me.Data.TabStop = False
		'
		'Data_report
		'
		Me.Data_report.AcceptsReturn = True
		Me.Data_report.BackColor = System.Drawing.SystemColors.Window
		Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data_report.Location = New System.Drawing.Point(248, 59)
		Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
		Me.Data_report.MaxLength = 0
		Me.Data_report.Name = "Data_report"
		Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data_report.Size = New System.Drawing.Size(96, 20)
		Me.Data_report.TabIndex = 8
		Me.Data_report.TabStop = False
		'
		'Importo
		'
		Me.Importo.AcceptsReturn = True
		Me.Importo.BackColor = System.Drawing.SystemColors.Window
		Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Importo.Location = New System.Drawing.Point(411, 59)
		Me.Importo.Margin = New System.Windows.Forms.Padding(4)
		Me.Importo.MaxLength = 0
		Me.Importo.Name = "Importo"
		Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Importo.Size = New System.Drawing.Size(128, 20)
		Me.Importo.TabIndex = 9
		Me.Importo.TabStop = False
		Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ComboSedeAmm
		'
		Me.ComboSedeAmm.FormattingEnabled = True
		Me.ComboSedeAmm.Location = New System.Drawing.Point(610, 37)
		Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboSedeAmm.Name = "ComboSedeAmm"
		Me.ComboSedeAmm.Size = New System.Drawing.Size(173, 21)
		Me.ComboSedeAmm.TabIndex = 6
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(437, 38)
		Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(173, 21)
		Me.ComboSede.TabIndex = 5
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(9, 38)
		Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(425, 21)
		Me.DcProgetto.TabIndex = 57
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label24.Location = New System.Drawing.Point(610, 19)
		Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(173, 15)
		Me.Label24.TabIndex = 35
		Me.Label24.Text = "Field"
		'
		'Label16
		'
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label16.Location = New System.Drawing.Point(544, 62)
		Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(108, 15)
		Me.Label16.TabIndex = 31
		Me.Label16.Text = "Balance"
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label15.Location = New System.Drawing.Point(11, 20)
		Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(76, 15)
		Me.Label15.TabIndex = 28
		Me.Label15.Text = "Project"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 62)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(76, 15)
		Me.Label1.TabIndex = 27
		Me.Label1.Text = "Date"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(151, 62)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(97, 15)
		Me.Label2.TabIndex = 26
		Me.Label2.Text = "Report Date"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label22.Location = New System.Drawing.Point(437, 20)
		Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(173, 15)
		Me.Label22.TabIndex = 25
		Me.Label22.Text = "Branch"
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(345, 62)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(65, 15)
		Me.Label13.TabIndex = 24
		Me.Label13.Text = "Amount"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Frame1
		'
		Me.Controls.Add(Me.Description)
		Me.Controls.Add(Me.DatareportOrigine)
		Me.Controls.Add(Me.DataOrigine)
		Me.Controls.Add(Me.AvereOrigine)
		Me.Controls.Add(Me.DareOrigine)
		Me.Controls.Add(Me.sedeAmmOriginale)
		Me.Controls.Add(Me.ProgettoOrigine)
		Me.Controls.Add(Me.SedeCompetenzaOrigine)
		Me.Controls.Add(Me.BudgetItemOrigine)
		Me.Controls.Add(Me.ValutaOrigine)
		Me.Controls.Add(Me.PropOrigine)
		Me.Controls.Add(Me.TotaleOriginale)
		Me.Controls.Add(Me.Riga)
		Me.Controls.Add(Me.Nrmov)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label18)
		Me.Controls.Add(Me.Label19)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label17)
		Me.Controls.Add(Me.Label20)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label25)
		Me.Controls.Add(Me.Label23)
		Me.Controls.Add(Me.Label27)
		Me.Controls.Add(Me.Label26)
		Me.Controls.Add(Me.Label3)
		'
		'Description
		'
		Me.Description.AcceptsReturn = True
		Me.Description.BackColor = System.Drawing.SystemColors.Window
		Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Description.Location = New System.Drawing.Point(771, 132)
		Me.Description.Margin = New System.Windows.Forms.Padding(4)
		Me.Description.MaxLength = 60
		Me.Description.Name = "Description"
		Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Description.Size = New System.Drawing.Size(355, 20)
		Me.Description.TabIndex = 57
		'
		'ContattoOrigine
		'
		'
		'DatareportOrigine
		'
		Me.DatareportOrigine.AcceptsReturn = True
		Me.DatareportOrigine.BackColor = System.Drawing.SystemColors.Window
		Me.DatareportOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DatareportOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DatareportOrigine.Location = New System.Drawing.Point(250, 132)
		Me.DatareportOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.DatareportOrigine.MaxLength = 0
		Me.DatareportOrigine.Name = "DatareportOrigine"
		Me.DatareportOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatareportOrigine.Size = New System.Drawing.Size(85, 20)
		Me.DatareportOrigine.TabIndex = 1
		Me.DatareportOrigine.TabStop = False
		'
		'DataOrigine
		'
		Me.DataOrigine.AcceptsReturn = True
		Me.DataOrigine.BackColor = System.Drawing.SystemColors.Window
		Me.DataOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataOrigine.Location = New System.Drawing.Point(58, 132)
		Me.DataOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.DataOrigine.MaxLength = 0
		Me.DataOrigine.Name = "DataOrigine"
		Me.DataOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataOrigine.Size = New System.Drawing.Size(85, 20)
		Me.DataOrigine.TabIndex = 0
		Me.DataOrigine.TabStop = False
		'
		'AvereOrigine
		'
		Me.AvereOrigine.AcceptsReturn = True
		Me.AvereOrigine.BackColor = System.Drawing.SystemColors.Window
		Me.AvereOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AvereOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AvereOrigine.Location = New System.Drawing.Point(580, 132)
		Me.AvereOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.AvereOrigine.MaxLength = 0
		Me.AvereOrigine.Name = "AvereOrigine"
		Me.AvereOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AvereOrigine.Size = New System.Drawing.Size(107, 20)
		Me.AvereOrigine.TabIndex = 3
		Me.AvereOrigine.TabStop = False
		Me.AvereOrigine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DareOrigine
		'
		Me.DareOrigine.AcceptsReturn = True
		Me.DareOrigine.BackColor = System.Drawing.SystemColors.Window
		Me.DareOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DareOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DareOrigine.Location = New System.Drawing.Point(399, 132)
		Me.DareOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.DareOrigine.MaxLength = 0
		Me.DareOrigine.Name = "DareOrigine"
		Me.DareOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DareOrigine.Size = New System.Drawing.Size(107, 20)
		Me.DareOrigine.TabIndex = 2
		Me.DareOrigine.TabStop = False
		Me.DareOrigine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'sedeAmmOriginale
		'
		Me.sedeAmmOriginale.AcceptsReturn = True
		Me.sedeAmmOriginale.BackColor = System.Drawing.SystemColors.Info
		Me.sedeAmmOriginale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.sedeAmmOriginale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.sedeAmmOriginale.Location = New System.Drawing.Point(570, 92)
		Me.sedeAmmOriginale.Margin = New System.Windows.Forms.Padding(4)
		Me.sedeAmmOriginale.MaxLength = 0
		Me.sedeAmmOriginale.Name = "sedeAmmOriginale"
		Me.sedeAmmOriginale.ReadOnly = True
		Me.sedeAmmOriginale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.sedeAmmOriginale.Size = New System.Drawing.Size(212, 20)
		Me.sedeAmmOriginale.TabIndex = 49
		Me.sedeAmmOriginale.TabStop = False
		'
		'ProgettoOrigine
		'
		Me.ProgettoOrigine.AcceptsReturn = True
		Me.ProgettoOrigine.BackColor = System.Drawing.SystemColors.Info
		Me.ProgettoOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ProgettoOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ProgettoOrigine.Location = New System.Drawing.Point(14, 92)
		Me.ProgettoOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgettoOrigine.MaxLength = 0
		Me.ProgettoOrigine.Name = "ProgettoOrigine"
		Me.ProgettoOrigine.ReadOnly = True
		Me.ProgettoOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ProgettoOrigine.Size = New System.Drawing.Size(341, 20)
		Me.ProgettoOrigine.TabIndex = 48
		Me.ProgettoOrigine.TabStop = False
		'
		'SedeCompetenzaOrigine
		'
		Me.SedeCompetenzaOrigine.AcceptsReturn = True
		Me.SedeCompetenzaOrigine.BackColor = System.Drawing.SystemColors.Info
		Me.SedeCompetenzaOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SedeCompetenzaOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SedeCompetenzaOrigine.Location = New System.Drawing.Point(356, 92)
		Me.SedeCompetenzaOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.SedeCompetenzaOrigine.MaxLength = 0
		Me.SedeCompetenzaOrigine.Name = "SedeCompetenzaOrigine"
		Me.SedeCompetenzaOrigine.ReadOnly = True
		Me.SedeCompetenzaOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SedeCompetenzaOrigine.Size = New System.Drawing.Size(212, 20)
		Me.SedeCompetenzaOrigine.TabIndex = 47
		Me.SedeCompetenzaOrigine.TabStop = False
		'
		'BudgetItemOrigine
		'
		Me.BudgetItemOrigine.AcceptsReturn = True
		Me.BudgetItemOrigine.BackColor = System.Drawing.SystemColors.Info
		Me.BudgetItemOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.BudgetItemOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.BudgetItemOrigine.Location = New System.Drawing.Point(67, 112)
		Me.BudgetItemOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.BudgetItemOrigine.MaxLength = 0
		Me.BudgetItemOrigine.Name = "BudgetItemOrigine"
		Me.BudgetItemOrigine.ReadOnly = True
		Me.BudgetItemOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BudgetItemOrigine.Size = New System.Drawing.Size(448, 20)
		Me.BudgetItemOrigine.TabIndex = 42
		Me.BudgetItemOrigine.TabStop = False
		'
		'ValutaOrigine
		'
		Me.ValutaOrigine.AcceptsReturn = True
		Me.ValutaOrigine.BackColor = System.Drawing.SystemColors.Info
		Me.ValutaOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ValutaOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ValutaOrigine.Location = New System.Drawing.Point(920, 57)
		Me.ValutaOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.ValutaOrigine.MaxLength = 0
		Me.ValutaOrigine.Name = "ValutaOrigine"
		Me.ValutaOrigine.ReadOnly = True
		Me.ValutaOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ValutaOrigine.Size = New System.Drawing.Size(96, 20)
		Me.ValutaOrigine.TabIndex = 40
		Me.ValutaOrigine.TabStop = False
		'
		'PropOrigine
		'
		Me.PropOrigine.AcceptsReturn = True
		Me.PropOrigine.BackColor = System.Drawing.SystemColors.Info
		Me.PropOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.PropOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PropOrigine.Location = New System.Drawing.Point(771, 57)
		Me.PropOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.PropOrigine.MaxLength = 0
		Me.PropOrigine.Name = "PropOrigine"
		Me.PropOrigine.ReadOnly = True
		Me.PropOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PropOrigine.Size = New System.Drawing.Size(75, 20)
		Me.PropOrigine.TabIndex = 38
		Me.PropOrigine.TabStop = False
		Me.PropOrigine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TotaleOriginale
		'
		Me.TotaleOriginale.AcceptsReturn = True
		Me.TotaleOriginale.BackColor = System.Drawing.SystemColors.Info
		Me.TotaleOriginale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotaleOriginale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotaleOriginale.Location = New System.Drawing.Point(472, 57)
		Me.TotaleOriginale.Margin = New System.Windows.Forms.Padding(4)
		Me.TotaleOriginale.MaxLength = 0
		Me.TotaleOriginale.Name = "TotaleOriginale"
		Me.TotaleOriginale.ReadOnly = True
		Me.TotaleOriginale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotaleOriginale.Size = New System.Drawing.Size(107, 20)
		Me.TotaleOriginale.TabIndex = 36
		Me.TotaleOriginale.TabStop = False
		Me.TotaleOriginale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Riga
		'
		Me.Riga.AcceptsReturn = True
		Me.Riga.BackColor = System.Drawing.Color.Red
		Me.Riga.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Riga.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Riga.Location = New System.Drawing.Point(1051, 77)
		Me.Riga.Margin = New System.Windows.Forms.Padding(4)
		Me.Riga.MaxLength = 0
		Me.Riga.Name = "Riga"
		Me.Riga.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Riga.Size = New System.Drawing.Size(75, 20)
		Me.Riga.TabIndex = 23
		Me.Riga.TabStop = False
		Me.Riga.Visible = False
		'
		'Nrmov
		'
		Me.Nrmov.AcceptsReturn = True
		Me.Nrmov.BackColor = System.Drawing.SystemColors.Info
		Me.Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nrmov.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nrmov.Location = New System.Drawing.Point(152, 57)
		Me.Nrmov.Margin = New System.Windows.Forms.Padding(4)
		Me.Nrmov.MaxLength = 0
		Me.Nrmov.Name = "Nrmov"
		Me.Nrmov.ReadOnly = True
		Me.Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nrmov.Size = New System.Drawing.Size(107, 20)
		Me.Nrmov.TabIndex = 13
		Me.Nrmov.TabStop = False
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(154, 135)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(97, 15)
		Me.Label7.TabIndex = 54
		Me.Label7.Text = "Report Date"
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(14, 135)
		Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(76, 15)
		Me.Label12.TabIndex = 53
		Me.Label12.Text = "Date"
		'
		'Label18
		'
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label18.Location = New System.Drawing.Point(346, 135)
		Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(55, 15)
		Me.Label18.TabIndex = 52
		Me.Label18.Text = "Debit"
		'
		'Label19
		'
		Me.Label19.BackColor = System.Drawing.SystemColors.Control
		Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label19.Location = New System.Drawing.Point(516, 135)
		Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label19.Name = "Label19"
		Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label19.Size = New System.Drawing.Size(97, 15)
		Me.Label19.TabIndex = 51
		Me.Label19.Text = "Credit"
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(698, 135)
		Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(108, 15)
		Me.Label11.TabIndex = 50
		Me.Label11.Text = "Description"
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label17.Location = New System.Drawing.Point(14, 77)
		Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(76, 15)
		Me.Label17.TabIndex = 46
		Me.Label17.Text = "Project"
		'
		'Label20
		'
		Me.Label20.BackColor = System.Drawing.SystemColors.Control
		Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label20.Location = New System.Drawing.Point(14, 115)
		Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label20.Name = "Label20"
		Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label20.Size = New System.Drawing.Size(97, 15)
		Me.Label20.TabIndex = 45
		Me.Label20.Text = "Budget Item"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(356, 77)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(151, 15)
		Me.Label5.TabIndex = 44
		Me.Label5.Text = "Branch"
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.SystemColors.Control
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label25.Location = New System.Drawing.Point(570, 77)
		Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(161, 15)
		Me.Label25.TabIndex = 43
		Me.Label25.Text = "Field"
		'
		'Label23
		'
		Me.Label23.BackColor = System.Drawing.SystemColors.Control
		Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label23.Location = New System.Drawing.Point(856, 59)
		Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label23.Name = "Label23"
		Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label23.Size = New System.Drawing.Size(65, 15)
		Me.Label23.TabIndex = 41
		Me.Label23.Text = "Currency"
		'
		'Label27
		'
		Me.Label27.BackColor = System.Drawing.SystemColors.Control
		Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label27.Location = New System.Drawing.Point(590, 59)
		Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label27.Name = "Label27"
		Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label27.Size = New System.Drawing.Size(183, 15)
		Me.Label27.TabIndex = 39
		Me.Label27.Text = "Proportion to be distributed"
		'
		'Label26
		'
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label26.Location = New System.Drawing.Point(280, 59)
		Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label26.Name = "Label26"
		Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label26.Size = New System.Drawing.Size(193, 15)
		Me.Label26.TabIndex = 37
		Me.Label26.Text = "Total amount of the line"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(14, 59)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(129, 15)
		Me.Label3.TabIndex = 14
		Me.Label3.Text = "Record Nr"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.Command14)
		Me.Frame3.Controls.Add(Me.Command13)
		Me.Frame3.Controls.Add(Me.Command2)
		Me.Frame3.Controls.Add(Me.saldoeuro)
		Me.Frame3.Controls.Add(Me.avere)
		Me.Frame3.Controls.Add(Me.Dare)
		Me.Frame3.Controls.Add(Me.Command1)
		Me.Frame3.Controls.Add(Me.ProgressBar1)
		Me.Frame3.Controls.Add(Me.Label8)
		Me.Frame3.Controls.Add(Me.Label6)
		Me.Frame3.Controls.Add(Me.Label4)
		Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame3.Location = New System.Drawing.Point(3, 249)
		Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(1132, 80)
		Me.Frame3.TabIndex = 15
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Total"
		'
		'Command14
		'
		Me.Command14.BackColor = System.Drawing.SystemColors.Control
		Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command14.Location = New System.Drawing.Point(805, 17)
		Me.Command14.Margin = New System.Windows.Forms.Padding(4)
		Me.Command14.Name = "Command14"
        Me.Command14.Text = "Import from Excel"
		Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command14.Size = New System.Drawing.Size(105, 57)
		Me.Command14.TabIndex = 76
		Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command14.UseVisualStyleBackColor = False
		'
		'Command13
		'
		Me.Command13.BackColor = System.Drawing.SystemColors.Control
		Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command13.Location = New System.Drawing.Point(698, 17)
		Me.Command13.Margin = New System.Windows.Forms.Padding(4)
		Me.Command13.Name = "Command13"
        Me.Command13.Text = "Summary"
		Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command13.Size = New System.Drawing.Size(105, 57)
		Me.Command13.TabIndex = 34
		Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command13.UseVisualStyleBackColor = False
		Me.Command13.Visible = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Location = New System.Drawing.Point(912, 17)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
        Me.Command2.Text = "Save"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(105, 57)
		Me.Command2.TabIndex = 33
		Me.Command2.TabStop = False
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'saldoeuro
		'
		Me.saldoeuro.AcceptsReturn = True
		Me.saldoeuro.BackColor = System.Drawing.SystemColors.Info
		Me.saldoeuro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.saldoeuro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.saldoeuro.Location = New System.Drawing.Point(427, 20)
		Me.saldoeuro.Margin = New System.Windows.Forms.Padding(4)
		Me.saldoeuro.MaxLength = 0
		Me.saldoeuro.Name = "saldoeuro"
		Me.saldoeuro.ReadOnly = True
		Me.saldoeuro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.saldoeuro.Size = New System.Drawing.Size(107, 20)
		Me.saldoeuro.TabIndex = 19
		Me.saldoeuro.TabStop = False
		Me.saldoeuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'avere
		'
		Me.avere.AcceptsReturn = True
		Me.avere.BackColor = System.Drawing.SystemColors.Info
		Me.avere.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.avere.ForeColor = System.Drawing.SystemColors.WindowText
		Me.avere.Location = New System.Drawing.Point(224, 20)
		Me.avere.Margin = New System.Windows.Forms.Padding(4)
		Me.avere.MaxLength = 0
		Me.avere.Name = "avere"
		Me.avere.ReadOnly = True
		Me.avere.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.avere.Size = New System.Drawing.Size(107, 20)
		Me.avere.TabIndex = 18
		Me.avere.TabStop = False
		Me.avere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Dare
		'
		Me.Dare.AcceptsReturn = True
		Me.Dare.BackColor = System.Drawing.SystemColors.Info
		Me.Dare.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Dare.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Dare.Location = New System.Drawing.Point(53, 20)
		Me.Dare.Margin = New System.Windows.Forms.Padding(4)
		Me.Dare.MaxLength = 0
		Me.Dare.Name = "Dare"
		Me.Dare.ReadOnly = True
		Me.Dare.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Dare.Size = New System.Drawing.Size(96, 20)
		Me.Dare.TabIndex = 17
		Me.Dare.TabStop = False
		Me.Dare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(1019, 17)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
        Me.Command1.Text = "Exit"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(105, 57)
		Me.Command1.TabIndex = 16
		Me.Command1.TabStop = False
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(14, 49)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(639, 10)
		Me.ProgressBar1.TabIndex = 32
		Me.ProgressBar1.Visible = False
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(373, 20)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(87, 21)
		Me.Label8.TabIndex = 22
		Me.Label8.Text = "Balance"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(171, 20)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(108, 21)
		Me.Label6.TabIndex = 21
		Me.Label6.Text = "Credit"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(11, 20)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(108, 21)
		Me.Label4.TabIndex = 20
		Me.Label4.Text = "Debit"
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(569, 463)
		Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
		Me.DataGrid1.RowHeadersWidth = 20
		Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowTemplate.Height = 18
		Me.DataGrid1.RowTemplate.ReadOnly = True
		Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid1.ShowCellErrors = False
		Me.DataGrid1.ShowEditingIcon = False
		Me.DataGrid1.ShowRowErrors = False
		Me.DataGrid1.Size = New System.Drawing.Size(566, 244)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 29
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'DataGrid2
		'
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(0, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1260, 31)
		Me.Label21.TabIndex = 10
		Me.Label21.Text = "Divert  Financial Records"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(8, 335)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(101, 20)
        Me.Label31.Text = "Clear filters"
        Me.Controls.Add(Me.Label31)
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(115, 335)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(206, 20)
        Me.Label30.Text = "Only B.Items Project A---->Z"
        Me.Controls.Add(Me.Label30)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(327, 335)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(143, 20)
        Me.Label14.Text = "View: Digit B.Items"
        Me.Controls.Add(Me.Label14)
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(476, 335)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(60, 20)
        Me.Label28.Text = "BADGE"
        Me.Controls.Add(Me.Label28)
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(542, 335)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 20)
        Me.Label9.Text = "Budget"
        Me.Controls.Add(Me.Label9)
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(608, 335)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(87, 20)
        Me.Label10.Text = "Budget Item"
        Me.Controls.Add(Me.Label10)
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(701, 335)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(101, 20)
        Me.Label29.Text = "Previous Rec."
        Me.Controls.Add(Me.Label29)
        '
        'Frame2
        '
        Me.Frame2.Location = New System.Drawing.Point(8, 361)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(1124, 60)
        Me.Frame2.Text = "Amount to be distributed among the projects"
        Me.Controls.Add(Me.Frame2)
        '
        'Command6
        '
        Me.Command6.Location = New System.Drawing.Point(8, 427)
        Me.Command6.Name = "Command6"
        Me.Command6.Size = New System.Drawing.Size(150, 30)
        Me.Command6.Text = "Edit Row"
        Me.Controls.Add(Me.Command6)
        '
        'DataCombo2
        '
        Me.DataCombo2.Location = New System.Drawing.Point(164, 427)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DataCombo2)
        '
        'DcBItem
        '
        Me.DcBItem.Location = New System.Drawing.Point(390, 427)
        Me.DcBItem.Name = "DcBItem"
        Me.DcBItem.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DcBItem)
        '
        'Option10
        '
        Me.Option10.Location = New System.Drawing.Point(616, 427)
        Me.Option10.Name = "Option10"
        Me.Option10.Size = New System.Drawing.Size(24, 24)
        Me.Option10.Text = ""
        Me.Controls.Add(Me.Option10)
        '
        'Option11
        '
        Me.Option11.Location = New System.Drawing.Point(646, 427)
        Me.Option11.Name = "Option11"
        Me.Option11.Size = New System.Drawing.Size(24, 24)
        Me.Option11.Text = ""
        Me.Controls.Add(Me.Option11)
        '
        'Option12
        '
        Me.Option12.Location = New System.Drawing.Point(676, 427)
        Me.Option12.Name = "Option12"
        Me.Option12.Size = New System.Drawing.Size(24, 24)
        Me.Option12.Text = ""
        Me.Controls.Add(Me.Option12)
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(706, 427)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.Text1)
        '
        'S_budget
        '
        Me.S_budget.Location = New System.Drawing.Point(832, 427)
        Me.S_budget.Name = "S_budget"
        Me.S_budget.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.S_budget)
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(958, 427)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.Text2)
		'
		'M_Partitadoppia_Ripartisci
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1140, 715)
		Me.Controls.Add(Me.frame5)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "M_Partitadoppia_Ripartisci"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.frame5.ResumeLayout(False)
		Me.frame5.PerformLayout()
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

    End Sub
End Class
