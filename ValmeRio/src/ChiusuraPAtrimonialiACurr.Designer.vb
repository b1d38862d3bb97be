<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ChiusuraPAtrimonialiACurr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Balance As System.Windows.Forms.TextBox
	Public WithEvents Saldo As System.Windows.Forms.TextBox
	Public WithEvents TDare As System.Windows.Forms.TextBox
	Public WithEvents TAvere As System.Windows.Forms.TextBox
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents DataReg As System.Windows.Forms.TextBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents Nr_RecordT As System.Windows.Forms.TextBox
	Public WithEvents righe As New System.Data.DataTable
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents DCSede As System.Windows.Forms.ComboBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraPAtrimonialiACurr))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command10 = New System.Windows.Forms.Button
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Balance = New System.Windows.Forms.TextBox
		Me.Saldo = New System.Windows.Forms.TextBox
		Me.TDare = New System.Windows.Forms.TextBox
		Me.TAvere = New System.Windows.Forms.TextBox
		Me.Descrizione = New System.Windows.Forms.TextBox
		Me.DataReg = New System.Windows.Forms.TextBox
		Me.Data = New System.Windows.Forms.TextBox
		Me.Nr_RecordT = New System.Windows.Forms.TextBox
		Me.righe = New System.Data.DataTable
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.DcProgettoL = New System.Windows.Forms.ComboBox
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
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
		Me.Button1 = New System.Windows.Forms.Button
		Me.TassoCambio = New System.Windows.Forms.TextBox
		Me.Label15 = New System.Windows.Forms.Label
		Me.Command8 = New System.Windows.Forms.Button
		CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
		Me.Command10.Location = New System.Drawing.Point(1045, 83)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(97, 49)
		Me.Command10.TabIndex = 35
		Me.Command10.TabStop = False
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command10, "G/C  conserva progetto e sede di competenza, estingue il field")
		Me.Command10.UseVisualStyleBackColor = False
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
		Me.Check2.Location = New System.Drawing.Point(776, 93)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(15, 15)
		Me.Check2.TabIndex = 32
		Me.Check2.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(1142, 83)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(87, 49)
		Me.Command4.TabIndex = 28
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(958, 83)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(87, 49)
		Me.Command2.TabIndex = 27
		Me.Command2.TabStop = False
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Balance
		'
		Me.Balance.AcceptsReturn = True
		Me.Balance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Balance.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Balance.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Balance.Location = New System.Drawing.Point(211, 112)
		Me.Balance.MaxLength = 0
		Me.Balance.Name = "Balance"
		Me.Balance.ReadOnly = True
		Me.Balance.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Balance.Size = New System.Drawing.Size(97, 20)
		Me.Balance.TabIndex = 18
		Me.Balance.TabStop = False
		Me.Balance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Saldo
		'
		Me.Saldo.AcceptsReturn = True
		Me.Saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Saldo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Saldo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Saldo.Location = New System.Drawing.Point(314, 111)
		Me.Saldo.MaxLength = 0
		Me.Saldo.Name = "Saldo"
		Me.Saldo.ReadOnly = True
		Me.Saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Saldo.Size = New System.Drawing.Size(97, 20)
		Me.Saldo.TabIndex = 16
		Me.Saldo.TabStop = False
		Me.Saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TDare
		'
		Me.TDare.AcceptsReturn = True
		Me.TDare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TDare.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TDare.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TDare.Location = New System.Drawing.Point(2, 112)
		Me.TDare.MaxLength = 0
		Me.TDare.Name = "TDare"
		Me.TDare.ReadOnly = True
		Me.TDare.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TDare.Size = New System.Drawing.Size(97, 20)
		Me.TDare.TabIndex = 14
		Me.TDare.TabStop = False
		Me.TDare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TAvere
		'
		Me.TAvere.AcceptsReturn = True
		Me.TAvere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TAvere.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TAvere.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TAvere.Location = New System.Drawing.Point(108, 112)
		Me.TAvere.MaxLength = 0
		Me.TAvere.Name = "TAvere"
		Me.TAvere.ReadOnly = True
		Me.TAvere.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TAvere.Size = New System.Drawing.Size(97, 20)
		Me.TAvere.TabIndex = 12
		Me.TAvere.TabStop = False
		Me.TAvere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Descrizione
		'
		Me.Descrizione.AcceptsReturn = True
		Me.Descrizione.BackColor = System.Drawing.Color.White
		Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Descrizione.Location = New System.Drawing.Point(89, 59)
		Me.Descrizione.MaxLength = 60
		Me.Descrizione.Name = "Descrizione"
		Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Descrizione.Size = New System.Drawing.Size(281, 20)
		Me.Descrizione.TabIndex = 3
		Me.Descrizione.Text = "Closing to HQ and grouping Currency"
		'
		'DataReg
		'
		Me.DataReg.AcceptsReturn = True
		Me.DataReg.BackColor = System.Drawing.SystemColors.Window
		Me.DataReg.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataReg.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataReg.Location = New System.Drawing.Point(891, 33)
		Me.DataReg.MaxLength = 0
		Me.DataReg.Name = "DataReg"
		Me.DataReg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataReg.Size = New System.Drawing.Size(84, 20)
		Me.DataReg.TabIndex = 2
		Me.DataReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Data
		'
		Me.Data.AcceptsReturn = True
		Me.Data.BackColor = System.Drawing.SystemColors.Window
		Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data.Location = New System.Drawing.Point(671, 33)
		Me.Data.MaxLength = 0
		Me.Data.Name = "Data"
		Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data.Size = New System.Drawing.Size(84, 20)
		Me.Data.TabIndex = 1
		Me.Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Nr_RecordT
		'
		Me.Nr_RecordT.AcceptsReturn = True
		Me.Nr_RecordT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Nr_RecordT.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nr_RecordT.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nr_RecordT.Location = New System.Drawing.Point(767, 111)
		Me.Nr_RecordT.MaxLength = 0
		Me.Nr_RecordT.Name = "Nr_RecordT"
		Me.Nr_RecordT.ReadOnly = True
		Me.Nr_RecordT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nr_RecordT.Size = New System.Drawing.Size(97, 20)
		Me.Nr_RecordT.TabIndex = 6
		Me.Nr_RecordT.TabStop = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(5, 138)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(1222, 9)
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
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(2, 153)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.RowHeadersWidth = 20
		Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowTemplate.Height = 18
		Me.DataGrid1.RowTemplate.ReadOnly = True
		Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.DataGrid1.ShowCellErrors = False
		Me.DataGrid1.ShowEditingIcon = False
		Me.DataGrid1.ShowRowErrors = False
		Me.DataGrid1.Size = New System.Drawing.Size(1222, 568)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 20
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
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
		Me.Label11.Location = New System.Drawing.Point(603, 93)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(167, 15)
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
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(314, 95)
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
		Me.Label5.Location = New System.Drawing.Point(211, 95)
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
		Me.Label4.Location = New System.Drawing.Point(2, 95)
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
		Me.Label3.Location = New System.Drawing.Point(108, 95)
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
		Me.Label2.Location = New System.Drawing.Point(7, 62)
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
		Me.Label1.Location = New System.Drawing.Point(770, 36)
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
		Me.Label7.Location = New System.Drawing.Point(621, 36)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(41, 15)
		Me.Label7.TabIndex = 8
		Me.Label7.Text = "Date"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(603, 114)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(169, 15)
		Me.Label9.TabIndex = 7
		Me.Label9.Text = "Last Rcd. Number"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(12, 35)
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
		Me.Label13.Location = New System.Drawing.Point(370, 62)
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
		Me.Label14.Location = New System.Drawing.Point(508, 62)
		Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(104, 15)
		Me.Label14.TabIndex = 42
		Me.Label14.Text = "To Currency"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'DCOr
		'
		Me.DCOr.FormattingEnabled = True
		Me.DCOr.Location = New System.Drawing.Point(431, 59)
		Me.DCOr.Name = "DCOr"
		Me.DCOr.Size = New System.Drawing.Size(77, 21)
		Me.DCOr.TabIndex = 43
		'
		'DcDest
		'
		Me.DcDest.FormattingEnabled = True
		Me.DcDest.Location = New System.Drawing.Point(613, 59)
		Me.DcDest.Name = "DcDest"
		Me.DcDest.Size = New System.Drawing.Size(77, 21)
		Me.DcDest.TabIndex = 44
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.Location = New System.Drawing.Point(871, 83)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(87, 49)
		Me.Button1.TabIndex = 45
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button1.UseVisualStyleBackColor = False
		'
		'TassoCambio
		'
		Me.TassoCambio.AcceptsReturn = True
		Me.TassoCambio.BackColor = System.Drawing.SystemColors.Window
		Me.TassoCambio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TassoCambio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TassoCambio.Location = New System.Drawing.Point(799, 59)
		Me.TassoCambio.MaxLength = 0
		Me.TassoCambio.Name = "TassoCambio"
		Me.TassoCambio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TassoCambio.Size = New System.Drawing.Size(97, 20)
		Me.TassoCambio.TabIndex = 46
		Me.TassoCambio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label15.Location = New System.Drawing.Point(696, 62)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(97, 15)
		Me.Label15.TabIndex = 47
		Me.Label15.Text = "Exch.Rate"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(1142, 33)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(87, 49)
		Me.Command8.TabIndex = 48
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		'
		'ChiusuraPAtrimonialiACurr
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1233, 722)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.TassoCambio)
		Me.Controls.Add(Me.Label15)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.DcDest)
		Me.Controls.Add(Me.DCOr)
		Me.Controls.Add(Me.Label14)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Command10)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Check2)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Balance)
		Me.Controls.Add(Me.Saldo)
		Me.Controls.Add(Me.TDare)
		Me.Controls.Add(Me.TAvere)
		Me.Controls.Add(Me.Descrizione)
		Me.Controls.Add(Me.DataReg)
		Me.Controls.Add(Me.Data)
		Me.Controls.Add(Me.Nr_RecordT)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.DcProgettoL)
		Me.Controls.Add(Me.DataGrid1)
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
		Me.Name = "ChiusuraPAtrimonialiACurr"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Npw - Non Profit World"
		CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents DCOr As System.Windows.Forms.ComboBox
    Public WithEvents DcDest As System.Windows.Forms.ComboBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents TassoCambio As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Command8 As System.Windows.Forms.Button
#End Region 
End Class
