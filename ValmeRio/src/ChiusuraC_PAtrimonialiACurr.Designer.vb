Partial Class ChiusuraC_PAtrimonialiACurr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraC_PAtrimonialiACurr))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Button10GV = New System.Windows.Forms.Button
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.BalanceGV = New System.Windows.Forms.TextBox
		Me.SaldoGV = New System.Windows.Forms.TextBox
		Me.TDareGV = New System.Windows.Forms.TextBox
		Me.TAvereGV = New System.Windows.Forms.TextBox
		Me.DescrizioneGV = New System.Windows.Forms.TextBox
		Me.DataTransazione = New System.Windows.Forms.TextBox
		Me.DataFine = New System.Windows.Forms.TextBox
		Me.Nr_RecordTGV = New System.Windows.Forms.TextBox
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
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.DCOr = New System.Windows.Forms.ComboBox
		Me.DcDest = New System.Windows.Forms.ComboBox
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.Label16 = New System.Windows.Forms.Label
		Me.DataGridGV = New System.Windows.Forms.DataGridView
		Me.DataInizio = New System.Windows.Forms.TextBox
		Me.TassoCambio = New System.Windows.Forms.TextBox
		Me.Label15 = New System.Windows.Forms.Label
		Me.Button8GV = New System.Windows.Forms.Button
		Me.Button1GV = New System.Windows.Forms.Button
		Me.Button4GV = New System.Windows.Forms.Button
		Me.Button2GV = New System.Windows.Forms.Button
		CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGridGV, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Button10GV
		'
		Me.Button10GV.BackColor = System.Drawing.SystemColors.Control
		Me.Button10GV.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button10GV.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button10GV.Image = CType(resources.GetObject("Button10GV.Image"), System.Drawing.Image)
		Me.Button10GV.Location = New System.Drawing.Point(1043, 109)
		Me.Button10GV.Name = "Button10GV"
		Me.Button10GV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button10GV.Size = New System.Drawing.Size(97, 49)
		Me.Button10GV.TabIndex = 35
		Me.Button10GV.TabStop = False
		Me.Button10GV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Button10GV, "G/C  conserva progetto e sede di competenza, estingue il field")
		Me.Button10GV.UseVisualStyleBackColor = False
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
		'Check2
		'
		Me.Check2.BackColor = System.Drawing.SystemColors.Control
		Me.Check2.Checked = True
		Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(596, 120)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(15, 15)
		Me.Check2.TabIndex = 32
		Me.Check2.UseVisualStyleBackColor = False
		'
		'BalanceGV
		'
		Me.BalanceGV.AcceptsReturn = True
		Me.BalanceGV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.BalanceGV.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.BalanceGV.ForeColor = System.Drawing.SystemColors.WindowText
		Me.BalanceGV.Location = New System.Drawing.Point(217, 138)
		Me.BalanceGV.MaxLength = 0
		Me.BalanceGV.Name = "BalanceGV"
		Me.BalanceGV.ReadOnly = True
		Me.BalanceGV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BalanceGV.Size = New System.Drawing.Size(97, 20)
		Me.BalanceGV.TabIndex = 18
		Me.BalanceGV.TabStop = False
		Me.BalanceGV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'SaldoGV
		'
		Me.SaldoGV.AcceptsReturn = True
		Me.SaldoGV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.SaldoGV.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SaldoGV.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SaldoGV.Location = New System.Drawing.Point(320, 138)
		Me.SaldoGV.MaxLength = 0
		Me.SaldoGV.Name = "SaldoGV"
		Me.SaldoGV.ReadOnly = True
		Me.SaldoGV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SaldoGV.Size = New System.Drawing.Size(97, 20)
		Me.SaldoGV.TabIndex = 16
		Me.SaldoGV.TabStop = False
		Me.SaldoGV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TDareGV
		'
		Me.TDareGV.AcceptsReturn = True
		Me.TDareGV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TDareGV.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TDareGV.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TDareGV.Location = New System.Drawing.Point(8, 138)
		Me.TDareGV.MaxLength = 0
		Me.TDareGV.Name = "TDareGV"
		Me.TDareGV.ReadOnly = True
		Me.TDareGV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TDareGV.Size = New System.Drawing.Size(97, 20)
		Me.TDareGV.TabIndex = 14
		Me.TDareGV.TabStop = False
		Me.TDareGV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TAvereGV
		'
		Me.TAvereGV.AcceptsReturn = True
		Me.TAvereGV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TAvereGV.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TAvereGV.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TAvereGV.Location = New System.Drawing.Point(114, 138)
		Me.TAvereGV.MaxLength = 0
		Me.TAvereGV.Name = "TAvereGV"
		Me.TAvereGV.ReadOnly = True
		Me.TAvereGV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TAvereGV.Size = New System.Drawing.Size(97, 20)
		Me.TAvereGV.TabIndex = 12
		Me.TAvereGV.TabStop = False
		Me.TAvereGV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DescrizioneGV
		'
		Me.DescrizioneGV.AcceptsReturn = True
		Me.DescrizioneGV.BackColor = System.Drawing.Color.White
		Me.DescrizioneGV.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DescrizioneGV.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DescrizioneGV.Location = New System.Drawing.Point(87, 85)
		Me.DescrizioneGV.MaxLength = 60
		Me.DescrizioneGV.Name = "DescrizioneGV"
		Me.DescrizioneGV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DescrizioneGV.Size = New System.Drawing.Size(281, 20)
		Me.DescrizioneGV.TabIndex = 5
		Me.DescrizioneGV.Text = "Closing to HQ and grouping Currency"
		'
		'DataTransazione
		'
		Me.DataTransazione.AcceptsReturn = True
		Me.DataTransazione.BackColor = System.Drawing.SystemColors.Window
		Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataTransazione.Location = New System.Drawing.Point(993, 59)
		Me.DataTransazione.MaxLength = 0
		Me.DataTransazione.Name = "DataTransazione"
		Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataTransazione.Size = New System.Drawing.Size(84, 20)
		Me.DataTransazione.TabIndex = 4
		Me.DataTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'DataFine
		'
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.SystemColors.Window
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(781, 59)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(84, 20)
		Me.DataFine.TabIndex = 3
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Nr_RecordTGV
		'
		Me.Nr_RecordTGV.AcceptsReturn = True
		Me.Nr_RecordTGV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Nr_RecordTGV.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nr_RecordTGV.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nr_RecordTGV.Location = New System.Drawing.Point(587, 138)
		Me.Nr_RecordTGV.MaxLength = 0
		Me.Nr_RecordTGV.Name = "Nr_RecordTGV"
		Me.Nr_RecordTGV.ReadOnly = True
		Me.Nr_RecordTGV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nr_RecordTGV.Size = New System.Drawing.Size(97, 20)
		Me.Nr_RecordTGV.TabIndex = 6
		Me.Nr_RecordTGV.TabStop = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(5, 161)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(1222, 9)
		Me.ProgressBar1.TabIndex = 10
		'
		'DcProgettoL
		'
		Me.DcProgettoL.FormattingEnabled = True
		Me.DcProgettoL.Location = New System.Drawing.Point(87, 59)
		Me.DcProgettoL.Name = "DcProgettoL"
		Me.DcProgettoL.Size = New System.Drawing.Size(281, 21)
		Me.DcProgettoL.TabIndex = 1
		'
		'DCSede
		'
		Me.DCSede.FormattingEnabled = True
		Me.DCSede.Location = New System.Drawing.Point(460, 59)
		Me.DCSede.Name = "DCSede"
		Me.DCSede.Size = New System.Drawing.Size(153, 21)
		Me.DCSede.TabIndex = 2
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(423, 120)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(167, 15)
		Me.Label11.TabIndex = 33
		Me.Label11.Text = "Use P and L C/Account"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(386, 62)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(65, 15)
		Me.Label8.TabIndex = 31
		Me.Label8.Text = "Branch"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(320, 121)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(97, 15)
		Me.Label6.TabIndex = 19
		Me.Label6.Text = "Diversions"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(217, 121)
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
		Me.Label4.Location = New System.Drawing.Point(8, 121)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(97, 15)
		Me.Label4.TabIndex = 15
		Me.Label4.Text = "Total debit"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(114, 121)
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
		Me.Label2.Location = New System.Drawing.Point(5, 88)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(76, 15)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "Description"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(872, 62)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(115, 15)
		Me.Label1.TabIndex = 9
		Me.Label1.Text = "Record Date"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(619, 62)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(79, 15)
		Me.Label7.TabIndex = 8
		Me.Label7.Text = "Period from"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(421, 141)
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
		Me.Label10.Location = New System.Drawing.Point(5, 61)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(71, 15)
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
		Me.Label21.Size = New System.Drawing.Size(1270, 28)
		Me.Label21.TabIndex = 4
		Me.Label21.Text = "Closing Currency Financial Acc. Group on Project's Branch"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(396, 88)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(61, 15)
		Me.Label13.TabIndex = 40
		Me.Label13.Text = "From Currency"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label14.Location = New System.Drawing.Point(539, 88)
		Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(78, 15)
		Me.Label14.TabIndex = 42
		Me.Label14.Text = "To Currency"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'DCOr
		'
		Me.DCOr.FormattingEnabled = True
		Me.DCOr.Location = New System.Drawing.Point(460, 85)
		Me.DCOr.Name = "DCOr"
		Me.DCOr.Size = New System.Drawing.Size(77, 21)
		Me.DCOr.TabIndex = 6
		'
		'DcDest
		'
		Me.DcDest.FormattingEnabled = True
		Me.DcDest.Location = New System.Drawing.Point(611, 85)
		Me.DcDest.Name = "DcDest"
		Me.DcDest.Size = New System.Drawing.Size(77, 21)
		Me.DcDest.TabIndex = 7
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(87, 31)
		Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(370, 21)
		Me.DCBItem.TabIndex = 0
		'
		'Label16
		'
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label16.Location = New System.Drawing.Point(5, 33)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(71, 15)
		Me.Label16.TabIndex = 50
		Me.Label16.Text = "Account"
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'DataGridGV
		'
		Me.DataGridGV.AllowUserToAddRows = False
		Me.DataGridGV.AllowUserToDeleteRows = False
		Me.DataGridGV.AllowUserToOrderColumns = True
		Me.DataGridGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.DataGridGV.Location = New System.Drawing.Point(5, 176)
		Me.DataGridGV.Name = "DataGridGV"
		Me.DataGridGV.RowHeadersWidth = 31
		Me.DataGridGV.RowTemplate.Height = 18
		Me.DataGridGV.Size = New System.Drawing.Size(1222, 547)
		Me.DataGridGV.TabIndex = 122
		'
		'DataInizio
		'
		Me.DataInizio.AcceptsReturn = True
		Me.DataInizio.BackColor = System.Drawing.SystemColors.Window
		Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio.Location = New System.Drawing.Point(691, 59)
		Me.DataInizio.MaxLength = 0
		Me.DataInizio.Name = "DataInizio"
		Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio.Size = New System.Drawing.Size(84, 20)
		Me.DataInizio.TabIndex = 123
		Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'TassoCambio
		'
		Me.TassoCambio.AcceptsReturn = True
		Me.TassoCambio.BackColor = System.Drawing.SystemColors.Window
		Me.TassoCambio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TassoCambio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TassoCambio.Location = New System.Drawing.Point(794, 85)
		Me.TassoCambio.MaxLength = 0
		Me.TassoCambio.Name = "TassoCambio"
		Me.TassoCambio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TassoCambio.Size = New System.Drawing.Size(97, 20)
		Me.TassoCambio.TabIndex = 124
		Me.TassoCambio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label15.Location = New System.Drawing.Point(691, 88)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(97, 15)
		Me.Label15.TabIndex = 125
		Me.Label15.Text = "Exch.Rate"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Button8GV
		'
		Me.Button8GV.BackColor = System.Drawing.SystemColors.Control
		Me.Button8GV.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button8GV.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button8GV.Image = CType(resources.GetObject("Button8GV.Image"), System.Drawing.Image)
		Me.Button8GV.Location = New System.Drawing.Point(1140, 59)
		Me.Button8GV.Name = "Button8GV"
		Me.Button8GV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button8GV.Size = New System.Drawing.Size(87, 49)
		Me.Button8GV.TabIndex = 48
		Me.Button8GV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button8GV.UseVisualStyleBackColor = False
		'
		'Button1GV
		'
		Me.Button1GV.BackColor = System.Drawing.SystemColors.Control
		Me.Button1GV.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1GV.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1GV.Image = CType(resources.GetObject("Button1GV.Image"), System.Drawing.Image)
		Me.Button1GV.Location = New System.Drawing.Point(869, 109)
		Me.Button1GV.Name = "Button1GV"
		Me.Button1GV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1GV.Size = New System.Drawing.Size(87, 49)
		Me.Button1GV.TabIndex = 9
		Me.Button1GV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button1GV.UseVisualStyleBackColor = False
		'
		'Button4GV
		'
		Me.Button4GV.BackColor = System.Drawing.SystemColors.Control
		Me.Button4GV.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button4GV.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button4GV.Image = CType(resources.GetObject("Button4GV.Image"), System.Drawing.Image)
		Me.Button4GV.Location = New System.Drawing.Point(1140, 109)
		Me.Button4GV.Name = "Button4GV"
		Me.Button4GV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button4GV.Size = New System.Drawing.Size(87, 49)
		Me.Button4GV.TabIndex = 28
		Me.Button4GV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button4GV.UseVisualStyleBackColor = False
		'
		'Button2GV
		'
		Me.Button2GV.BackColor = System.Drawing.SystemColors.Control
		Me.Button2GV.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button2GV.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button2GV.Image = CType(resources.GetObject("Button2GV.Image"), System.Drawing.Image)
		Me.Button2GV.Location = New System.Drawing.Point(956, 109)
		Me.Button2GV.Name = "Button2GV"
		Me.Button2GV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button2GV.Size = New System.Drawing.Size(87, 49)
		Me.Button2GV.TabIndex = 27
		Me.Button2GV.TabStop = False
		Me.Button2GV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button2GV.UseVisualStyleBackColor = False
		'
		'ChiusuraC_PAtrimonialiACurr
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1233, 722)
		Me.Controls.Add(Me.TassoCambio)
		Me.Controls.Add(Me.Label15)
		Me.Controls.Add(Me.DataInizio)
		Me.Controls.Add(Me.DataGridGV)
		Me.Controls.Add(Me.Label16)
		Me.Controls.Add(Me.DCBItem)
		Me.Controls.Add(Me.Button8GV)
		Me.Controls.Add(Me.Button1GV)
		Me.Controls.Add(Me.DcDest)
		Me.Controls.Add(Me.DCOr)
		Me.Controls.Add(Me.Label14)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Button10GV)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Check2)
		Me.Controls.Add(Me.Button4GV)
		Me.Controls.Add(Me.Button2GV)
		Me.Controls.Add(Me.BalanceGV)
		Me.Controls.Add(Me.SaldoGV)
		Me.Controls.Add(Me.TDareGV)
		Me.Controls.Add(Me.TAvereGV)
		Me.Controls.Add(Me.DescrizioneGV)
		Me.Controls.Add(Me.DataTransazione)
		Me.Controls.Add(Me.DataFine)
		Me.Controls.Add(Me.Nr_RecordTGV)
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
		Me.Name = "ChiusuraC_PAtrimonialiACurr"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Npw - Non Profit World"
		CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGridGV, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
