<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Movimenti_OutOfRange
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
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents DataReport As System.Windows.Forms.TextBox
	Public WithEvents Progetto As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents s_Dare_locale As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents s_Dare_euro As System.Windows.Forms.TextBox
	Public WithEvents S_Avere_Euro As System.Windows.Forms.TextBox
	Public WithEvents S_Avere_Locale As System.Windows.Forms.TextBox
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Movimenti_OutOfRange))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.DCValute = New System.Windows.Forms.ComboBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.DataReport = New System.Windows.Forms.TextBox()
		Me.Progetto = New System.Windows.Forms.TextBox()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.s_Dare_locale = New System.Windows.Forms.TextBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.s_Dare_euro = New System.Windows.Forms.TextBox()
		Me.S_Avere_Euro = New System.Windows.Forms.TextBox()
		Me.S_Avere_Locale = New System.Windows.Forms.TextBox()
		Me.Command18 = New System.Windows.Forms.Button()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.DCValute)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Command9)
		Me.Frame1.Controls.Add(Me.DataReport)
		Me.Frame1.Controls.Add(Me.Progetto)
		Me.Frame1.Controls.Add(Me.Command8)
		Me.Frame1.Controls.Add(Me.Command2)
		Me.Frame1.Controls.Add(Me.s_Dare_locale)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.s_Dare_euro)
		Me.Frame1.Controls.Add(Me.S_Avere_Euro)
		Me.Frame1.Controls.Add(Me.S_Avere_Locale)
		Me.Frame1.Controls.Add(Me.Command18)
		Me.Frame1.Controls.Add(Me.Label10)
		Me.Frame1.Controls.Add(Me.Label14)
		Me.Frame1.Controls.Add(Me.Label13)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 39)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(1356, 169)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		'
		'DCValute
		'
		Me.DCValute.FormattingEnabled = True
		Me.DCValute.Location = New System.Drawing.Point(321, 48)
		Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
		Me.DCValute.Name = "DCValute"
		Me.DCValute.Size = New System.Drawing.Size(73, 21)
		Me.DCValute.TabIndex = 33
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(213, 50)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(85, 21)
		Me.Label3.TabIndex = 34
		Me.Label3.Text = "Currency"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Command9
		'
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command9.Location = New System.Drawing.Point(11, 89)
		Me.Command9.Margin = New System.Windows.Forms.Padding(4)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(183, 70)
		Me.Command9.TabIndex = 19
		Me.Command9.Text = "Change Report Date"
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command9.UseVisualStyleBackColor = False
		'
		'DataReport
		'
		Me.DataReport.AcceptsReturn = True
		Me.DataReport.BackColor = System.Drawing.Color.White
		Me.DataReport.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataReport.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataReport.Location = New System.Drawing.Point(108, 49)
		Me.DataReport.Margin = New System.Windows.Forms.Padding(4)
		Me.DataReport.MaxLength = 0
		Me.DataReport.Name = "DataReport"
		Me.DataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataReport.Size = New System.Drawing.Size(96, 20)
		Me.DataReport.TabIndex = 18
		Me.DataReport.TabStop = False
		Me.DataReport.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Progetto
		'
		Me.Progetto.AcceptsReturn = True
		Me.Progetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Progetto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Progetto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Progetto.Location = New System.Drawing.Point(16, 20)
		Me.Progetto.Margin = New System.Windows.Forms.Padding(4)
		Me.Progetto.MaxLength = 0
		Me.Progetto.Name = "Progetto"
		Me.Progetto.ReadOnly = True
		Me.Progetto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Progetto.Size = New System.Drawing.Size(873, 20)
		Me.Progetto.TabIndex = 17
		Me.Progetto.TabStop = False
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(583, 89)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(183, 70)
		Me.Command8.TabIndex = 16
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(201, 89)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(183, 70)
		Me.Command2.TabIndex = 15
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		's_Dare_locale
		'
		Me.s_Dare_locale.AcceptsReturn = True
		Me.s_Dare_locale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.s_Dare_locale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.s_Dare_locale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.s_Dare_locale.Location = New System.Drawing.Point(853, 98)
		Me.s_Dare_locale.Margin = New System.Windows.Forms.Padding(4)
		Me.s_Dare_locale.MaxLength = 0
		Me.s_Dare_locale.Name = "s_Dare_locale"
		Me.s_Dare_locale.ReadOnly = True
		Me.s_Dare_locale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.s_Dare_locale.Size = New System.Drawing.Size(148, 20)
		Me.s_Dare_locale.TabIndex = 11
		Me.s_Dare_locale.TabStop = False
		Me.s_Dare_locale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(392, 89)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(183, 70)
		Me.Command1.TabIndex = 10
		Me.Command1.Text = "Divert spent"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		's_Dare_euro
		'
		Me.s_Dare_euro.AcceptsReturn = True
		Me.s_Dare_euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.s_Dare_euro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.s_Dare_euro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.s_Dare_euro.Location = New System.Drawing.Point(853, 128)
		Me.s_Dare_euro.Margin = New System.Windows.Forms.Padding(4)
		Me.s_Dare_euro.MaxLength = 0
		Me.s_Dare_euro.Name = "s_Dare_euro"
		Me.s_Dare_euro.ReadOnly = True
		Me.s_Dare_euro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.s_Dare_euro.Size = New System.Drawing.Size(148, 20)
		Me.s_Dare_euro.TabIndex = 7
		Me.s_Dare_euro.TabStop = False
		Me.s_Dare_euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'S_Avere_Euro
		'
		Me.S_Avere_Euro.AcceptsReturn = True
		Me.S_Avere_Euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.S_Avere_Euro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.S_Avere_Euro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.S_Avere_Euro.Location = New System.Drawing.Point(1003, 128)
		Me.S_Avere_Euro.Margin = New System.Windows.Forms.Padding(4)
		Me.S_Avere_Euro.MaxLength = 0
		Me.S_Avere_Euro.Name = "S_Avere_Euro"
		Me.S_Avere_Euro.ReadOnly = True
		Me.S_Avere_Euro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S_Avere_Euro.Size = New System.Drawing.Size(148, 20)
		Me.S_Avere_Euro.TabIndex = 6
		Me.S_Avere_Euro.TabStop = False
		Me.S_Avere_Euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'S_Avere_Locale
		'
		Me.S_Avere_Locale.AcceptsReturn = True
		Me.S_Avere_Locale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.S_Avere_Locale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.S_Avere_Locale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.S_Avere_Locale.Location = New System.Drawing.Point(1003, 98)
		Me.S_Avere_Locale.Margin = New System.Windows.Forms.Padding(4)
		Me.S_Avere_Locale.MaxLength = 0
		Me.S_Avere_Locale.Name = "S_Avere_Locale"
		Me.S_Avere_Locale.ReadOnly = True
		Me.S_Avere_Locale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.S_Avere_Locale.Size = New System.Drawing.Size(148, 20)
		Me.S_Avere_Locale.TabIndex = 5
		Me.S_Avere_Locale.TabStop = False
		Me.S_Avere_Locale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command18
		'
		Me.Command18.BackColor = System.Drawing.SystemColors.Control
		Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
		Me.Command18.Location = New System.Drawing.Point(1163, 90)
		Me.Command18.Margin = New System.Windows.Forms.Padding(4)
		Me.Command18.Name = "Command18"
		Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command18.Size = New System.Drawing.Size(183, 70)
		Me.Command18.TabIndex = 3
		Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command18.UseVisualStyleBackColor = False
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(11, 50)
		Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(97, 21)
		Me.Label10.TabIndex = 20
		Me.Label10.Text = "Report Date"
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label14.Location = New System.Drawing.Point(1003, 79)
		Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(149, 21)
		Me.Label14.TabIndex = 13
		Me.Label14.Text = "Credit"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(832, 79)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(149, 21)
		Me.Label13.TabIndex = 12
		Me.Label13.Text = "Debit"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(800, 128)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(87, 21)
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "Euro"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(800, 98)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(87, 21)
		Me.Label7.TabIndex = 8
		Me.Label7.Text = "Currency"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 20)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(76, 21)
		Me.Label1.TabIndex = 1
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(11, 217)
		Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
		Me.DataGrid1.RowHeadersWidth = 20
		Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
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
		Me.DataGrid1.Size = New System.Drawing.Size(1335, 582)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 21
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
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
		Me.Label21.Size = New System.Drawing.Size(1356, 31)
		Me.Label21.TabIndex = 2
		Me.Label21.Text = "Accounting records"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Movimenti_OutOfRange
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1355, 806)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.Name = "Movimenti_OutOfRange"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Globali.InitializeDataGridView(Me.DataGrid1)

	End Sub
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
#End Region
End Class
