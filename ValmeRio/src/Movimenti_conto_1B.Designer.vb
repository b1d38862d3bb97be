<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Movimenti_conto_1B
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
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents s_locale As System.Windows.Forms.TextBox
	Public WithEvents s_euro As System.Windows.Forms.TextBox
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents S_budget As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents Elenco As New System.Data.DataTable
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo7 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo6 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents DataInizio As System.Windows.Forms.TextBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents DataCombo9 As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Movimenti_conto_1B))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.Descrizione = New System.Windows.Forms.TextBox
		Me.s_locale = New System.Windows.Forms.TextBox
		Me.s_euro = New System.Windows.Forms.TextBox
		Me.Command18 = New System.Windows.Forms.Button
		Me.S_budget = New System.Windows.Forms.TextBox
		Me.Command8 = New System.Windows.Forms.Button
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
		Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
		Me.Elenco = New System.Data.DataTable
		Me.SSTab1 = New System.Windows.Forms.TabControl
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.DataCombo1 = New System.Windows.Forms.ComboBox
		Me.DCValute = New System.Windows.Forms.ComboBox
		Me.DataCombo7 = New System.Windows.Forms.ComboBox
		Me.DataCombo6 = New System.Windows.Forms.ComboBox
		Me.DataCombo3 = New System.Windows.Forms.ComboBox
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.Command7 = New System.Windows.Forms.Button
		Me.DataFine = New System.Windows.Forms.TextBox
		Me.DataInizio = New System.Windows.Forms.TextBox
		Me.Check1 = New System.Windows.Forms.CheckBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.Command10 = New System.Windows.Forms.Button
		Me.DataCombo9 = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me._SSTab1_TabPage1.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
		Me.ComboLingua.TabIndex = 29
		Me.ComboLingua.Text = "IT"
		'
		'Descrizione
		'
		Me.Descrizione.AcceptsReturn = True
		Me.Descrizione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Descrizione.Location = New System.Drawing.Point(8, 3)
		Me.Descrizione.MaxLength = 0
		Me.Descrizione.Name = "Descrizione"
		Me.Descrizione.ReadOnly = True
		Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Descrizione.Size = New System.Drawing.Size(429, 20)
		Me.Descrizione.TabIndex = 24
		Me.Descrizione.TabStop = False
		'
		's_locale
		'
		Me.s_locale.AcceptsReturn = True
		Me.s_locale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.s_locale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.s_locale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.s_locale.Location = New System.Drawing.Point(847, 76)
		Me.s_locale.MaxLength = 0
		Me.s_locale.Name = "s_locale"
		Me.s_locale.ReadOnly = True
		Me.s_locale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.s_locale.Size = New System.Drawing.Size(81, 20)
		Me.s_locale.TabIndex = 23
		Me.s_locale.TabStop = False
		Me.s_locale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		's_euro
		'
		Me.s_euro.AcceptsReturn = True
		Me.s_euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.s_euro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.s_euro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.s_euro.Location = New System.Drawing.Point(928, 76)
		Me.s_euro.MaxLength = 0
		Me.s_euro.Name = "s_euro"
		Me.s_euro.ReadOnly = True
		Me.s_euro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.s_euro.Size = New System.Drawing.Size(81, 20)
		Me.s_euro.TabIndex = 22
		Me.s_euro.TabStop = False
		Me.s_euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command18
		'
		Me.Command18.BackColor = System.Drawing.SystemColors.Control
		Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
		Me.Command18.Location = New System.Drawing.Point(905, 128)
		Me.Command18.Name = "Command18"
		Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command18.Size = New System.Drawing.Size(104, 57)
		Me.Command18.TabIndex = 21
		Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command18.UseVisualStyleBackColor = False
		'
		'S_budget
		'
		Me.S_budget.AcceptsReturn = True
		Me.S_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.S_budget.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.S_budget.ForeColor = System.Drawing.SystemColors.WindowText
		Me.S_budget.Location = New System.Drawing.Point(847, 100)
		Me.S_budget.MaxLength = 0
		Me.S_budget.Name = "S_budget"
		Me.S_budget.ReadOnly = True
		Me.S_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S_budget.Size = New System.Drawing.Size(81, 20)
		Me.S_budget.TabIndex = 20
		Me.S_budget.TabStop = False
		Me.S_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(792, 128)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(104, 57)
		Me.Command8.TabIndex = 19
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(0, 32)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(786, 154)
		Me.SSTab1.TabIndex = 7
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.Descrizione)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label11)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label7)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label9)
		Me._SSTab1_TabPage0.Controls.Add(Me.DataCombo1)
		Me._SSTab1_TabPage0.Controls.Add(Me.DCValute)
		Me._SSTab1_TabPage0.Controls.Add(Me.DataCombo7)
		Me._SSTab1_TabPage0.Controls.Add(Me.DataCombo6)
		Me._SSTab1_TabPage0.Controls.Add(Me.DataCombo3)
		Me._SSTab1_TabPage0.Controls.Add(Me.Text1)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command7)
		Me._SSTab1_TabPage0.Controls.Add(Me.DataFine)
		Me._SSTab1_TabPage0.Controls.Add(Me.DataInizio)
		Me._SSTab1_TabPage0.Controls.Add(Me.Check1)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label3)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label6)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label12)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label17)
		Me._SSTab1_TabPage0.Controls.Add(Me.Label15)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(778, 128)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Filters"
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(521, 31)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(105, 17)
		Me.Label11.TabIndex = 16
		Me.Label11.Text = "Field"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(502, 55)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(57, 17)
		Me.Label7.TabIndex = 18
		Me.Label7.Text = "Currency"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(384, 104)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(121, 20)
		Me.Label9.TabIndex = 37
		Me.Label9.Text = "Filter empty BADGE"
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(81, 53)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(411, 21)
		Me.DataCombo1.TabIndex = 34
		'
		'DCValute
		'
		Me.DCValute.FormattingEnabled = True
		Me.DCValute.Location = New System.Drawing.Point(562, 53)
		Me.DCValute.Name = "DCValute"
		Me.DCValute.Size = New System.Drawing.Size(73, 21)
		Me.DCValute.TabIndex = 13
		'
		'DataCombo7
		'
		Me.DataCombo7.FormattingEnabled = True
		Me.DataCombo7.Location = New System.Drawing.Point(81, 29)
		Me.DataCombo7.Name = "DataCombo7"
		Me.DataCombo7.Size = New System.Drawing.Size(143, 21)
		Me.DataCombo7.TabIndex = 12
		'
		'DataCombo6
		'
		Me.DataCombo6.FormattingEnabled = True
		Me.DataCombo6.Location = New System.Drawing.Point(632, 29)
		Me.DataCombo6.Name = "DataCombo6"
		Me.DataCombo6.Size = New System.Drawing.Size(143, 21)
		Me.DataCombo6.TabIndex = 11
		'
		'DataCombo3
		'
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(349, 29)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(143, 21)
		Me.DataCombo3.TabIndex = 10
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.Color.White
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(81, 104)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(284, 20)
		Me.Text1.TabIndex = 8
		Me.Text1.TabStop = False
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(679, 63)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(96, 57)
		Me.Command7.TabIndex = 9
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		'
		'DataFine
		'
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.Color.White
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(154, 78)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(73, 20)
		Me.DataFine.TabIndex = 27
		Me.DataFine.TabStop = False
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataInizio
		'
		Me.DataInizio.AcceptsReturn = True
		Me.DataInizio.BackColor = System.Drawing.Color.White
		Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio.Location = New System.Drawing.Point(81, 78)
		Me.DataInizio.MaxLength = 0
		Me.DataInizio.Name = "DataInizio"
		Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio.Size = New System.Drawing.Size(73, 20)
		Me.DataInizio.TabIndex = 28
		Me.DataInizio.TabStop = False
		Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Check1
		'
		Me.Check1.BackColor = System.Drawing.SystemColors.Control
		Me.Check1.Checked = True
		Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.Location = New System.Drawing.Point(505, 104)
		Me.Check1.Name = "Check1"
		Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check1.Size = New System.Drawing.Size(17, 20)
		Me.Check1.TabIndex = 36
		Me.Check1.UseVisualStyleBackColor = False
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(230, 31)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(119, 17)
		Me.Label3.TabIndex = 14
		Me.Label3.Text = "Branch"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(8, 80)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(73, 17)
		Me.Label6.TabIndex = 15
		Me.Label6.Text = "Period"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(8, 31)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(73, 17)
		Me.Label12.TabIndex = 17
		Me.Label12.Text = "Entering Branch"
		Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label17.Location = New System.Drawing.Point(8, 106)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(73, 17)
		Me.Label17.TabIndex = 30
		Me.Label17.Text = "Find string"
		Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label15.Location = New System.Drawing.Point(8, 55)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(73, 17)
		Me.Label15.TabIndex = 35
		Me.Label15.Text = "Project"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.Command10)
		Me._SSTab1_TabPage1.Controls.Add(Me.DataCombo9)
		Me._SSTab1_TabPage1.Controls.Add(Me.Label1)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(778, 128)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "New Values"
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
		Me.Command10.Location = New System.Drawing.Point(650, 37)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(104, 65)
		Me.Command10.TabIndex = 33
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command10.UseVisualStyleBackColor = False
		'
		'DataCombo9
		'
		Me.DataCombo9.FormattingEnabled = True
		Me.DataCombo9.Location = New System.Drawing.Point(258, 37)
		Me.DataCombo9.Name = "DataCombo9"
		Me.DataCombo9.Size = New System.Drawing.Size(265, 21)
		Me.DataCombo9.TabIndex = 31
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(146, 39)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(113, 17)
		Me.Label1.TabIndex = 32
		Me.Label1.Text = "New BADGE"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(792, 76)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(49, 17)
		Me.Label5.TabIndex = 26
		Me.Label5.Text = "Balances"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(792, 100)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(49, 17)
		Me.Label8.TabIndex = 25
		Me.Label8.Text = "Budget"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-3, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1017, 29)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Records By BADGE"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(1, 192)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(1009, 9)
		Me.ProgressBar1.TabIndex = 49
		Me.ProgressBar1.Visible = False
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
		Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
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
		Me.DataGrid1.Location = New System.Drawing.Point(4, 208)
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
		Me.DataGrid1.Size = New System.Drawing.Size(1005, 437)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 50
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'Movimenti_conto_1B
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1011, 646)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.s_locale)
		Me.Controls.Add(Me.s_euro)
		Me.Controls.Add(Me.Command18)
		Me.Controls.Add(Me.S_budget)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "Movimenti_conto_1B"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me._SSTab1_TabPage0.PerformLayout()
		Me._SSTab1_TabPage1.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
#End Region
End Class
