<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ChiusuraCCG
	Inherits System.Windows.Forms.Form
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Button3CCG As System.Windows.Forms.Button
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Button2CCG As System.Windows.Forms.Button
	Public WithEvents TDareConv As System.Windows.Forms.TextBox
	Public WithEvents Saldo As System.Windows.Forms.TextBox
	Public WithEvents TDare As System.Windows.Forms.TextBox
	Public WithEvents TDareEuro As System.Windows.Forms.TextBox
	Public WithEvents DescrizioneCCG As System.Windows.Forms.TextBox
	Public WithEvents DataReg As System.Windows.Forms.TextBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents Nr_RecordTCCG As System.Windows.Forms.TextBox
	Public WithEvents righe As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
	Public WithEvents DCSede As System.Windows.Forms.ComboBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraCCG))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Button3CCG = New System.Windows.Forms.Button
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.TDareConv = New System.Windows.Forms.TextBox
		Me.Saldo = New System.Windows.Forms.TextBox
		Me.TDare = New System.Windows.Forms.TextBox
		Me.TDareEuro = New System.Windows.Forms.TextBox
		Me.DescrizioneCCG = New System.Windows.Forms.TextBox
		Me.DataReg = New System.Windows.Forms.TextBox
		Me.Data = New System.Windows.Forms.TextBox
		Me.Nr_RecordTCCG = New System.Windows.Forms.TextBox
		Me.righe = New System.Data.DataTable
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.DcProgettoL = New System.Windows.Forms.ComboBox
		Me.DCSede = New System.Windows.Forms.ComboBox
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
		Me.DCBLineCCG = New System.Windows.Forms.ComboBox
		Me.DataGridCCG = New System.Windows.Forms.DataGridView
		Me.DataI = New System.Windows.Forms.TextBox
		Me.Command8 = New System.Windows.Forms.Button
		Me.ButtonCCG = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Button2CCG = New System.Windows.Forms.Button
		CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGridCCG, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Button3CCG
		'
		Me.Button3CCG.BackColor = System.Drawing.SystemColors.Control
		Me.Button3CCG.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button3CCG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button3CCG.Image = CType(resources.GetObject("Button3CCG.Image"), System.Drawing.Image)
		Me.Button3CCG.Location = New System.Drawing.Point(1043, 84)
		Me.Button3CCG.Name = "Button3CCG"
		Me.Button3CCG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button3CCG.Size = New System.Drawing.Size(97, 49)
		Me.Button3CCG.TabIndex = 9
		Me.Button3CCG.TabStop = False
		Me.Button3CCG.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Button3CCG, "G/C  conserva progetto e sede di competenza, estingue il field")
		Me.Button3CCG.UseVisualStyleBackColor = False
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
		Me.ComboLingua.TabIndex = 30
		Me.ComboLingua.Text = "IT"
		'
		'TDareConv
		'
		Me.TDareConv.AcceptsReturn = True
		Me.TDareConv.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TDareConv.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TDareConv.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TDareConv.Location = New System.Drawing.Point(217, 113)
		Me.TDareConv.MaxLength = 0
		Me.TDareConv.Name = "TDareConv"
		Me.TDareConv.ReadOnly = True
		Me.TDareConv.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TDareConv.Size = New System.Drawing.Size(97, 20)
		Me.TDareConv.TabIndex = 21
		Me.TDareConv.TabStop = False
		Me.TDareConv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Saldo
		'
		Me.Saldo.AcceptsReturn = True
		Me.Saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Saldo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Saldo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Saldo.Location = New System.Drawing.Point(320, 113)
		Me.Saldo.MaxLength = 0
		Me.Saldo.Name = "Saldo"
		Me.Saldo.ReadOnly = True
		Me.Saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Saldo.Size = New System.Drawing.Size(97, 20)
		Me.Saldo.TabIndex = 23
		Me.Saldo.TabStop = False
		Me.Saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TDare
		'
		Me.TDare.AcceptsReturn = True
		Me.TDare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TDare.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TDare.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TDare.Location = New System.Drawing.Point(8, 113)
		Me.TDare.MaxLength = 0
		Me.TDare.Name = "TDare"
		Me.TDare.ReadOnly = True
		Me.TDare.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TDare.Size = New System.Drawing.Size(97, 20)
		Me.TDare.TabIndex = 17
		Me.TDare.TabStop = False
		Me.TDare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TDareEuro
		'
		Me.TDareEuro.AcceptsReturn = True
		Me.TDareEuro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TDareEuro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TDareEuro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TDareEuro.Location = New System.Drawing.Point(114, 113)
		Me.TDareEuro.MaxLength = 0
		Me.TDareEuro.Name = "TDareEuro"
		Me.TDareEuro.ReadOnly = True
		Me.TDareEuro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TDareEuro.Size = New System.Drawing.Size(97, 20)
		Me.TDareEuro.TabIndex = 19
		Me.TDareEuro.TabStop = False
		Me.TDareEuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DescrizioneCCG
		'
		Me.DescrizioneCCG.AcceptsReturn = True
		Me.DescrizioneCCG.BackColor = System.Drawing.Color.White
		Me.DescrizioneCCG.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DescrizioneCCG.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DescrizioneCCG.Location = New System.Drawing.Point(87, 60)
		Me.DescrizioneCCG.MaxLength = 60
		Me.DescrizioneCCG.Name = "DescrizioneCCG"
		Me.DescrizioneCCG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DescrizioneCCG.Size = New System.Drawing.Size(281, 20)
		Me.DescrizioneCCG.TabIndex = 5
		Me.DescrizioneCCG.Text = "Diversion to losses"
		'
		'DataReg
		'
		Me.DataReg.AcceptsReturn = True
		Me.DataReg.BackColor = System.Drawing.SystemColors.Window
		Me.DataReg.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataReg.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataReg.Location = New System.Drawing.Point(993, 34)
		Me.DataReg.MaxLength = 0
		Me.DataReg.Name = "DataReg"
		Me.DataReg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataReg.Size = New System.Drawing.Size(84, 20)
		Me.DataReg.TabIndex = 4
		Me.DataReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Data
		'
		Me.Data.AcceptsReturn = True
		Me.Data.BackColor = System.Drawing.SystemColors.Window
		Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data.Location = New System.Drawing.Point(781, 34)
		Me.Data.MaxLength = 0
		Me.Data.Name = "Data"
		Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data.Size = New System.Drawing.Size(84, 20)
		Me.Data.TabIndex = 3
		Me.Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Nr_RecordTCCG
		'
		Me.Nr_RecordTCCG.AcceptsReturn = True
		Me.Nr_RecordTCCG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Nr_RecordTCCG.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nr_RecordTCCG.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nr_RecordTCCG.Location = New System.Drawing.Point(587, 113)
		Me.Nr_RecordTCCG.MaxLength = 0
		Me.Nr_RecordTCCG.Name = "Nr_RecordTCCG"
		Me.Nr_RecordTCCG.ReadOnly = True
		Me.Nr_RecordTCCG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nr_RecordTCCG.Size = New System.Drawing.Size(97, 20)
		Me.Nr_RecordTCCG.TabIndex = 25
		Me.Nr_RecordTCCG.TabStop = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(5, 139)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(1222, 9)
		Me.ProgressBar1.TabIndex = 27
		'
		'DcProgettoL
		'
		Me.DcProgettoL.FormattingEnabled = True
		Me.DcProgettoL.Location = New System.Drawing.Point(87, 34)
		Me.DcProgettoL.Name = "DcProgettoL"
		Me.DcProgettoL.Size = New System.Drawing.Size(281, 21)
		Me.DcProgettoL.TabIndex = 0
		'
		'DCSede
		'
		Me.DCSede.FormattingEnabled = True
		Me.DCSede.Location = New System.Drawing.Point(460, 34)
		Me.DCSede.Name = "DCSede"
		Me.DCSede.Size = New System.Drawing.Size(153, 21)
		Me.DCSede.TabIndex = 1
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(386, 37)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(65, 15)
		Me.Label8.TabIndex = 13
		Me.Label8.Text = "Branch"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(320, 96)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(97, 15)
		Me.Label6.TabIndex = 22
		Me.Label6.Text = "Diversions"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(217, 96)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(97, 15)
		Me.Label5.TabIndex = 20
		Me.Label5.Text = "Tot. Converted"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(8, 96)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(97, 15)
		Me.Label4.TabIndex = 16
		Me.Label4.Text = "Total Currency"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(114, 96)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(97, 15)
		Me.Label3.TabIndex = 18
		Me.Label3.Text = "Total Euro"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(5, 63)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(76, 15)
		Me.Label2.TabIndex = 15
		Me.Label2.Text = "Description"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(872, 37)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(115, 15)
		Me.Label1.TabIndex = 12
		Me.Label1.Text = "Record Date"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(619, 37)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(79, 15)
		Me.Label7.TabIndex = 28
		Me.Label7.Text = "Period from"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(421, 116)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(160, 15)
		Me.Label9.TabIndex = 24
		Me.Label9.Text = "Last Rcd. Number"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(5, 36)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(71, 15)
		Me.Label10.TabIndex = 14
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
		Me.Label13.Location = New System.Drawing.Point(375, 63)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(82, 15)
		Me.Label13.TabIndex = 29
		Me.Label13.Text = "Contra Account"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'DCBLineCCG
		'
		Me.DCBLineCCG.FormattingEnabled = True
		Me.DCBLineCCG.Location = New System.Drawing.Point(460, 60)
		Me.DCBLineCCG.Name = "DCBLineCCG"
		Me.DCBLineCCG.Size = New System.Drawing.Size(405, 21)
		Me.DCBLineCCG.TabIndex = 6
		'
		'DataGridCCG
		'
		Me.DataGridCCG.AllowUserToAddRows = False
		Me.DataGridCCG.AllowUserToDeleteRows = False
		Me.DataGridCCG.AllowUserToOrderColumns = True
		Me.DataGridCCG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.DataGridCCG.Location = New System.Drawing.Point(5, 154)
		Me.DataGridCCG.Name = "DataGridCCG"
		Me.DataGridCCG.RowHeadersWidth = 31
		Me.DataGridCCG.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.DataGridCCG.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		Me.DataGridCCG.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.DataGridCCG.RowTemplate.Height = 18
		Me.DataGridCCG.Size = New System.Drawing.Size(1222, 569)
		Me.DataGridCCG.TabIndex = 26
		'
		'DataI
		'
		Me.DataI.AcceptsReturn = True
		Me.DataI.BackColor = System.Drawing.SystemColors.Window
		Me.DataI.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataI.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataI.Location = New System.Drawing.Point(691, 34)
		Me.DataI.MaxLength = 0
		Me.DataI.Name = "DataI"
		Me.DataI.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataI.Size = New System.Drawing.Size(84, 20)
		Me.DataI.TabIndex = 2
		Me.DataI.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(1140, 34)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(87, 49)
		Me.Command8.TabIndex = 11
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		'
		'ButtonCCG
		'
		Me.ButtonCCG.BackColor = System.Drawing.SystemColors.Control
		Me.ButtonCCG.Cursor = System.Windows.Forms.Cursors.Default
		Me.ButtonCCG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ButtonCCG.Image = CType(resources.GetObject("ButtonCCG.Image"), System.Drawing.Image)
		Me.ButtonCCG.Location = New System.Drawing.Point(869, 84)
		Me.ButtonCCG.Name = "ButtonCCG"
		Me.ButtonCCG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ButtonCCG.Size = New System.Drawing.Size(87, 49)
		Me.ButtonCCG.TabIndex = 7
		Me.ButtonCCG.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ButtonCCG.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(1140, 84)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(87, 49)
		Me.Command4.TabIndex = 10
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Button2CCG
		'
		Me.Button2CCG.BackColor = System.Drawing.SystemColors.Control
		Me.Button2CCG.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button2CCG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button2CCG.Image = CType(resources.GetObject("Button2CCG.Image"), System.Drawing.Image)
		Me.Button2CCG.Location = New System.Drawing.Point(956, 84)
		Me.Button2CCG.Name = "Button2CCG"
		Me.Button2CCG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button2CCG.Size = New System.Drawing.Size(87, 49)
		Me.Button2CCG.TabIndex = 8
		Me.Button2CCG.TabStop = False
		Me.Button2CCG.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button2CCG.UseVisualStyleBackColor = False
		'
		'ChiusuraCCG
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1233, 722)
		Me.Controls.Add(Me.DataI)
		Me.Controls.Add(Me.DataGridCCG)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.ButtonCCG)
		Me.Controls.Add(Me.DCBLineCCG)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Button3CCG)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Button2CCG)
		Me.Controls.Add(Me.TDareConv)
		Me.Controls.Add(Me.Saldo)
		Me.Controls.Add(Me.TDare)
		Me.Controls.Add(Me.TDareEuro)
		Me.Controls.Add(Me.DescrizioneCCG)
		Me.Controls.Add(Me.DataReg)
		Me.Controls.Add(Me.Data)
		Me.Controls.Add(Me.Nr_RecordTCCG)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.DcProgettoL)
		Me.Controls.Add(Me.DCSede)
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
		Me.Name = "ChiusuraCCG"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Npw - Non Profit World"
		CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGridCCG, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents DCBLineCCG As System.Windows.Forms.ComboBox
    Public WithEvents ButtonCCG As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Friend WithEvents DataGridCCG As System.Windows.Forms.DataGridView
    Public WithEvents DataI As System.Windows.Forms.TextBox
End Class
