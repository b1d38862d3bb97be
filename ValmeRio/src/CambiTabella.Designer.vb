<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambiTabella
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
	Public WithEvents Option51 As System.Windows.Forms.RadioButton
	Public WithEvents Option50 As System.Windows.Forms.RadioButton
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Inizio As System.Windows.Forms.TextBox
	Public WithEvents Fine As System.Windows.Forms.TextBox
	Public WithEvents Tasso As System.Windows.Forms.TextBox
	Public WithEvents TassoCalcolato As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command35 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents DcProgettoL1 As System.Windows.Forms.ComboBox
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents DataGridMiss As System.Windows.Forms.DataGridView
    Public WithEvents DInizio As System.Windows.Forms.TextBox
    Public WithEvents DFine As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambiTabella))
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.DInizio = New System.Windows.Forms.TextBox()
        Me.DFine = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Inizio = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Option51 = New System.Windows.Forms.RadioButton()
        Me.Option50 = New System.Windows.Forms.RadioButton()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.Fine = New System.Windows.Forms.TextBox()
        Me.Tasso = New System.Windows.Forms.TextBox()
        Me.TassoCalcolato = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.DcProgettoL1 = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGridMiss = New System.Windows.Forms.DataGridView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridMiss, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Frame3.Controls.Add(Me.DInizio)
        Me.Frame3.Controls.Add(Me.DFine)
        Me.Frame3.Controls.Add(Me.Label10)
        Me.Frame3.Controls.Add(Me.Inizio)
        Me.Frame3.Controls.Add(Me.Button1)
        Me.Frame3.Controls.Add(Me.Option51)
        Me.Frame3.Controls.Add(Me.Option50)
        Me.Frame3.Controls.Add(Me.Check2)
        Me.Frame3.Controls.Add(Me.Command1)
        Me.Frame3.Controls.Add(Me.Command35)
        Me.Frame3.Controls.Add(Me.Fine)
        Me.Frame3.Controls.Add(Me.Tasso)
        Me.Frame3.Controls.Add(Me.TassoCalcolato)
        Me.Frame3.Controls.Add(Me.Command3)
        Me.Frame3.Controls.Add(Me.ProgressBar1)
        Me.Frame3.Controls.Add(Me.DCValute)
        Me.Frame3.Controls.Add(Me.DcProgettoL1)
        Me.Frame3.Controls.Add(Me.Label23)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Frame3.Location = New System.Drawing.Point(1, 25)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(1281, 99)
        Me.Frame3.TabIndex = 9
        Me.Frame3.TabStop = False
        '
        'DInizio
        '
        Me.DInizio.AcceptsReturn = True
        Me.DInizio.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.DInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DInizio.Location = New System.Drawing.Point(476, 73)
        Me.DInizio.MaxLength = 0
        Me.DInizio.Name = "DInizio"
        Me.DInizio.ReadOnly = True
        Me.DInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DInizio.Size = New System.Drawing.Size(73, 20)
        Me.DInizio.TabIndex = 39
        Me.DInizio.TabStop = False
        Me.DInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DFine
        '
        Me.DFine.AcceptsReturn = True
        Me.DFine.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.DFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DFine.Location = New System.Drawing.Point(549, 73)
        Me.DFine.MaxLength = 0
        Me.DFine.Name = "DFine"
        Me.DFine.ReadOnly = True
        Me.DFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DFine.Size = New System.Drawing.Size(79, 20)
        Me.DFine.TabIndex = 38
        Me.DFine.TabStop = False
        Me.DFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(476, 58)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(152, 15)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "Start             End"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Inizio
        '
        Me.Inizio.AcceptsReturn = True
        Me.Inizio.BackColor = System.Drawing.SystemColors.Window
        Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inizio.Location = New System.Drawing.Point(378, 32)
        Me.Inizio.MaxLength = 0
        Me.Inizio.Name = "Inizio"
        Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inizio.Size = New System.Drawing.Size(73, 20)
        Me.Inizio.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(971, 15)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(94, 49)
        Me.Button1.TabIndex = 26
        Me.Button1.TabStop = False
        Me.Button1.Text = "Import"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Option51
        '
        Me.Option51.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Option51.Checked = True
        Me.Option51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option51.Location = New System.Drawing.Point(179, 76)
        Me.Option51.Name = "Option51"
        Me.Option51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option51.Size = New System.Drawing.Size(167, 15)
        Me.Option51.TabIndex = 24
        Me.Option51.TabStop = True
        Me.Option51.Text = "Use Report Date"
        Me.Option51.UseVisualStyleBackColor = False
        '
        'Option50
        '
        Me.Option50.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Option50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option50.Location = New System.Drawing.Point(12, 76)
        Me.Option50.Name = "Option50"
        Me.Option50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option50.Size = New System.Drawing.Size(167, 15)
        Me.Option50.TabIndex = 23
        Me.Option50.TabStop = True
        Me.Option50.Text = "Use Summary Date"
        Me.Option50.UseVisualStyleBackColor = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(346, 76)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(15, 15)
        Me.Check2.TabIndex = 22
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(1065, 15)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(94, 49)
        Me.Command1.TabIndex = 13
        Me.Command1.TabStop = False
        Me.Command1.Text = "Apply rates"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.Location = New System.Drawing.Point(1159, 15)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(94, 49)
        Me.Command35.TabIndex = 12
        Me.Command35.TabStop = False
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Fine
        '
        Me.Fine.AcceptsReturn = True
        Me.Fine.BackColor = System.Drawing.SystemColors.Window
        Me.Fine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Fine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fine.Location = New System.Drawing.Point(450, 32)
        Me.Fine.MaxLength = 0
        Me.Fine.Name = "Fine"
        Me.Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fine.Size = New System.Drawing.Size(73, 20)
        Me.Fine.TabIndex = 3
        '
        'Tasso
        '
        Me.Tasso.AcceptsReturn = True
        Me.Tasso.BackColor = System.Drawing.SystemColors.Window
        Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Tasso.Location = New System.Drawing.Point(529, 32)
        Me.Tasso.MaxLength = 0
        Me.Tasso.Name = "Tasso"
        Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tasso.Size = New System.Drawing.Size(90, 20)
        Me.Tasso.TabIndex = 4
        Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TassoCalcolato
        '
        Me.TassoCalcolato.AcceptsReturn = True
        Me.TassoCalcolato.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TassoCalcolato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TassoCalcolato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TassoCalcolato.Location = New System.Drawing.Point(619, 32)
        Me.TassoCalcolato.MaxLength = 0
        Me.TassoCalcolato.Name = "TassoCalcolato"
        Me.TassoCalcolato.ReadOnly = True
        Me.TassoCalcolato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TassoCalcolato.Size = New System.Drawing.Size(90, 20)
        Me.TassoCalcolato.TabIndex = 5
        Me.TassoCalcolato.TabStop = False
        Me.TassoCalcolato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(715, 15)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(94, 37)
        Me.Command3.TabIndex = 10
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(634, 80)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(610, 13)
        Me.ProgressBar1.TabIndex = 14
        Me.ProgressBar1.Visible = False
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(304, 32)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(73, 21)
        Me.DCValute.TabIndex = 1
        '
        'DcProgettoL1
        '
        Me.DcProgettoL1.FormattingEnabled = True
        Me.DcProgettoL1.Location = New System.Drawing.Point(7, 32)
        Me.DcProgettoL1.Name = "DcProgettoL1"
        Me.DcProgettoL1.Size = New System.Drawing.Size(295, 21)
        Me.DcProgettoL1.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(361, 76)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(143, 15)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "Use Doc. Date"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(619, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(90, 15)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Avg Rate"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(7, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(217, 15)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Project"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(308, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(69, 15)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Currency"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(378, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(73, 15)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "From"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(450, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(73, 15)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "To"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(529, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(90, 15)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Rate"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Label9)
        Me.Frame2.Controls.Add(Me.DataGrid1)
        Me.Frame2.Controls.Add(Me.DataGridMiss)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.Controls.Add(Me.DataGrid2)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(5, 130)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1267, 563)
        Me.Frame2.TabIndex = 6
        Me.Frame2.TabStop = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(903, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(145, 15)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Missing Rates"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle26
        Me.DataGrid1.Location = New System.Drawing.Point(8, 16)
        Me.DataGrid1.Name = "DataGrid1"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle27
        DataGridViewCellStyle28.ForeColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle28.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle28.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.RowsDefaultCellStyle = DataGridViewCellStyle28
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.Size = New System.Drawing.Size(889, 323)
        Me.DataGrid1.TabIndex = 97
        '
        'DataGridMiss
        '
        Me.DataGridMiss.AllowUserToAddRows = False
        Me.DataGridMiss.AllowUserToDeleteRows = False
        Me.DataGridMiss.AllowUserToOrderColumns = True
        Me.DataGridMiss.BackgroundColor = System.Drawing.Color.Moccasin
        Me.DataGridMiss.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGridMiss.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle29
        Me.DataGridMiss.ColumnHeadersHeight = 60
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle30.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle30.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle30.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle30.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridMiss.DefaultCellStyle = DataGridViewCellStyle30
        Me.DataGridMiss.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridMiss.Location = New System.Drawing.Point(903, 34)
        Me.DataGridMiss.Name = "DataGridMiss"
        Me.DataGridMiss.ReadOnly = True
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle31.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle31.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle31.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle31.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle31.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.RowHeadersDefaultCellStyle = DataGridViewCellStyle31
        Me.DataGridMiss.RowHeadersWidth = 20
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.Moccasin
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.RowTemplate.Height = 18
        Me.DataGridMiss.RowTemplate.ReadOnly = True
        Me.DataGridMiss.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridMiss.ShowCellErrors = False
        Me.DataGridMiss.ShowEditingIcon = False
        Me.DataGridMiss.ShowRowErrors = False
        Me.DataGridMiss.Size = New System.Drawing.Size(359, 511)
        Me.DataGridMiss.StandardTab = True
        Me.DataGridMiss.TabIndex = 35
        Me.DataGridMiss.TabStop = False
        Me.DataGridMiss.VirtualMode = True
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(7, 342)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(105, 15)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "ERRORS"
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.LightGray
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle32.BackColor = System.Drawing.Color.OrangeRed
        DataGridViewCellStyle32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle32
        Me.DataGrid2.ColumnHeadersHeight = 36
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle33.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle33
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(8, 357)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle25
        Me.DataGrid2.RowHeadersWidth = 20
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 18
        Me.DataGrid2.RowTemplate.ReadOnly = True
        Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid2.ShowCellErrors = False
        Me.DataGrid2.ShowEditingIcon = False
        Me.DataGrid2.ShowRowErrors = False
        Me.DataGrid2.Size = New System.Drawing.Size(889, 184)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 8
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-13, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(1302, 27)
        Me.Label25.TabIndex = 8
        Me.Label25.Text = "Exchange Rates"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CommonDialog1Open
        '
        Me.CommonDialog1Open.FileName = "OpenFileDialog1"
        '
        'CambiTabella
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1277, 696)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "CambiTabella"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridMiss, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
