<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PagamentiEmissione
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
	Friend WithEvents CheckEstero As System.Windows.Forms.CheckBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents TotalePortafoglio As System.Windows.Forms.TextBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Valuta As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ImportoEmissione As System.Windows.Forms.TextBox
	Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Portafoglio As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Friend WithEvents Solo6 As System.Windows.Forms.CheckBox
	Friend WithEvents Excl5 As System.Windows.Forms.CheckBox
	Friend WithEvents Solo4 As System.Windows.Forms.CheckBox
	Friend WithEvents Excl4 As System.Windows.Forms.CheckBox
	Friend WithEvents Solo5 As System.Windows.Forms.CheckBox
	Friend WithEvents Solo3 As System.Windows.Forms.CheckBox
	Friend WithEvents Solo2 As System.Windows.Forms.CheckBox
	Friend WithEvents Solo1 As System.Windows.Forms.CheckBox
	Friend WithEvents Excl3 As System.Windows.Forms.CheckBox
	Friend WithEvents Excl2 As System.Windows.Forms.CheckBox
	Friend WithEvents Excl1 As System.Windows.Forms.CheckBox
	Friend WithEvents CheckSoloITA As System.Windows.Forms.CheckBox
	Friend WithEvents CheckSepa As System.Windows.Forms.CheckBox
	Friend WithEvents CheckEuro As System.Windows.Forms.CheckBox
	Public WithEvents lblLabels1 As System.Windows.Forms.Label
	Public WithEvents lblLabels3 As System.Windows.Forms.Label
	Public WithEvents lblLabels0 As System.Windows.Forms.Label
	Public WithEvents lblLabels2 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PagamentiEmissione))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command4 = New System.Windows.Forms.Button()
		Me.TotalePortafoglio = New System.Windows.Forms.TextBox()
		Me.Data = New System.Windows.Forms.TextBox()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.ImportoEmissione = New System.Windows.Forms.TextBox()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.DataGrid2 = New System.Windows.Forms.DataGridView()
		Me.Elenco = New System.Data.DataTable()
		Me.DataCombo1 = New System.Windows.Forms.ComboBox()
		Me.lblLabels1 = New System.Windows.Forms.Label()
		Me.lblLabels3 = New System.Windows.Forms.Label()
		Me.lblLabels0 = New System.Windows.Forms.Label()
		Me.lblLabels2 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.CheckEstero = New System.Windows.Forms.CheckBox()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Valuta = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Solo6 = New System.Windows.Forms.CheckBox()
		Me.Excl5 = New System.Windows.Forms.CheckBox()
		Me.Solo4 = New System.Windows.Forms.CheckBox()
		Me.Excl4 = New System.Windows.Forms.CheckBox()
		Me.Solo5 = New System.Windows.Forms.CheckBox()
		Me.Solo3 = New System.Windows.Forms.CheckBox()
		Me.Solo2 = New System.Windows.Forms.CheckBox()
		Me.Solo1 = New System.Windows.Forms.CheckBox()
		Me.Excl3 = New System.Windows.Forms.CheckBox()
		Me.Excl2 = New System.Windows.Forms.CheckBox()
		Me.Excl1 = New System.Windows.Forms.CheckBox()
		Me.CheckSoloITA = New System.Windows.Forms.CheckBox()
		Me.CheckSepa = New System.Windows.Forms.CheckBox()
		Me.CheckEuro = New System.Windows.Forms.CheckBox()
		Me.Frame2.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(864, 38)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(89, 49)
		Me.Command4.TabIndex = 13
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'TotalePortafoglio
		'
		Me.TotalePortafoglio.AcceptsReturn = True
		Me.TotalePortafoglio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TotalePortafoglio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotalePortafoglio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotalePortafoglio.Location = New System.Drawing.Point(562, 61)
		Me.TotalePortafoglio.MaxLength = 0
		Me.TotalePortafoglio.Name = "TotalePortafoglio"
		Me.TotalePortafoglio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotalePortafoglio.Size = New System.Drawing.Size(105, 20)
		Me.TotalePortafoglio.TabIndex = 9
		Me.TotalePortafoglio.TabStop = False
		Me.TotalePortafoglio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Data
		'
		Me.Data.AcceptsReturn = True
		Me.Data.BackColor = System.Drawing.Color.White
		Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data.Location = New System.Drawing.Point(70, 61)
		Me.Data.MaxLength = 0
		Me.Data.Name = "Data"
		Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data.Size = New System.Drawing.Size(89, 20)
		Me.Data.TabIndex = 7
		Me.Data.TabStop = False
		Me.Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(767, 38)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(89, 49)
		Me.Command2.TabIndex = 6
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'ImportoEmissione
		'
		Me.ImportoEmissione.AcceptsReturn = True
		Me.ImportoEmissione.BackColor = System.Drawing.Color.White
		Me.ImportoEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ImportoEmissione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ImportoEmissione.Location = New System.Drawing.Point(264, 61)
		Me.ImportoEmissione.MaxLength = 0
		Me.ImportoEmissione.Name = "ImportoEmissione"
		Me.ImportoEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImportoEmissione.Size = New System.Drawing.Size(84, 20)
		Me.ImportoEmissione.TabIndex = 5
		Me.ImportoEmissione.TabStop = False
		Me.ImportoEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Command9)
		Me.Frame2.Controls.Add(Me.DataGrid1)
		Me.Frame2.Controls.Add(Me.DataGrid2)
		Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame2.Location = New System.Drawing.Point(10, 142)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(955, 520)
		Me.Frame2.TabIndex = 0
		Me.Frame2.TabStop = False
		'
		'Command9
		'
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command9.Location = New System.Drawing.Point(516, 10)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(100, 57)
		Me.Command9.TabIndex = 21
		Me.Command9.Text = "Rebuild 1 F."
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command9.UseVisualStyleBackColor = False
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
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
		DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(6, 10)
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
		Me.DataGrid1.Size = New System.Drawing.Size(504, 500)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 1
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'DataGrid2
		'
		Me.DataGrid2.AllowUserToAddRows = False
		Me.DataGrid2.AllowUserToDeleteRows = False
		Me.DataGrid2.AllowUserToOrderColumns = True
		Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle5
		Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(622, 10)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.ReadOnly = True
		DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
		Me.DataGrid2.RowHeadersWidth = 20
		Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowTemplate.Height = 16
		Me.DataGrid2.RowTemplate.ReadOnly = True
		Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid2.ShowCellErrors = False
		Me.DataGrid2.ShowEditingIcon = False
		Me.DataGrid2.ShowRowErrors = False
		Me.DataGrid2.Size = New System.Drawing.Size(330, 500)
		Me.DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 3
		Me.DataGrid2.TabStop = False
		Me.DataGrid2.VirtualMode = True
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(70, 39)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(480, 21)
		Me.DataCombo1.TabIndex = 11
		'
		'lblLabels1
		'
		Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels1.Location = New System.Drawing.Point(7, 42)
		Me.lblLabels1.Name = "lblLabels1"
		Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels1.Size = New System.Drawing.Size(60, 15)
		Me.lblLabels1.TabIndex = 12
		Me.lblLabels1.Text = "Account"
		'
		'lblLabels3
		'
		Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels3.Location = New System.Drawing.Point(472, 64)
		Me.lblLabels3.Name = "lblLabels3"
		Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels3.Size = New System.Drawing.Size(90, 15)
		Me.lblLabels3.TabIndex = 10
		Me.lblLabels3.Text = "Total duty"
		Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'lblLabels0
		'
		Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels0.Location = New System.Drawing.Point(7, 64)
		Me.lblLabels0.Name = "lblLabels0"
		Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels0.Size = New System.Drawing.Size(60, 15)
		Me.lblLabels0.TabIndex = 8
		Me.lblLabels0.Text = "Due Date"
		'
		'lblLabels2
		'
		Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels2.Location = New System.Drawing.Point(159, 64)
		Me.lblLabels2.Name = "lblLabels2"
		Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels2.Size = New System.Drawing.Size(105, 15)
		Me.lblLabels2.TabIndex = 4
		Me.lblLabels2.Text = "Amount of Payments"
		Me.lblLabels2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-57, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1088, 29)
		Me.Label21.TabIndex = 2
		Me.Label21.Text = "Submit Payments"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CheckEstero
		'
		Me.CheckEstero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CheckEstero.ForeColor = System.Drawing.Color.Navy
		Me.CheckEstero.Location = New System.Drawing.Point(410, 84)
		Me.CheckEstero.Name = "CheckEstero"
		Me.CheckEstero.Size = New System.Drawing.Size(110, 16)
		Me.CheckEstero.TabIndex = 14
		Me.CheckEstero.Text = "Int.Payment"
		Me.CheckEstero.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CheckEstero.UseVisualStyleBackColor = True
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.Location = New System.Drawing.Point(673, 39)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(89, 49)
		Me.Button1.TabIndex = 15
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Valuta
		'
		Me.Valuta.AcceptsReturn = True
		Me.Valuta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Valuta.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Valuta.Location = New System.Drawing.Point(613, 39)
		Me.Valuta.MaxLength = 0
		Me.Valuta.Name = "Valuta"
		Me.Valuta.ReadOnly = True
		Me.Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Valuta.Size = New System.Drawing.Size(54, 20)
		Me.Valuta.TabIndex = 17
		Me.Valuta.TabStop = False
		Me.Valuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(556, 42)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(51, 15)
		Me.Label1.TabIndex = 18
		Me.Label1.Text = "Currency"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Solo6
		'
		Me.Solo6.AutoSize = True
		Me.Solo6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo6.ForeColor = System.Drawing.Color.Navy
		Me.Solo6.Location = New System.Drawing.Point(705, 129)
		Me.Solo6.Name = "Solo6"
		Me.Solo6.Size = New System.Drawing.Size(53, 17)
		Me.Solo6.TabIndex = 131
		Me.Solo6.Text = "Staff"
		Me.Solo6.UseVisualStyleBackColor = True
		'
		'Excl5
		'
		Me.Excl5.AutoSize = True
		Me.Excl5.Checked = True
		Me.Excl5.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl5.ForeColor = System.Drawing.Color.Navy
		Me.Excl5.Location = New System.Drawing.Point(705, 105)
		Me.Excl5.Name = "Excl5"
		Me.Excl5.Size = New System.Drawing.Size(85, 17)
		Me.Excl5.TabIndex = 130
		Me.Excl5.Text = "Excl. Staff"
		Me.Excl5.UseVisualStyleBackColor = True
		'
		'Solo4
		'
		Me.Solo4.AutoSize = True
		Me.Solo4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo4.ForeColor = System.Drawing.Color.Navy
		Me.Solo4.Location = New System.Drawing.Point(566, 129)
		Me.Solo4.Name = "Solo4"
		Me.Solo4.Size = New System.Drawing.Size(53, 17)
		Me.Solo4.TabIndex = 129
		Me.Solo4.Text = "Staff"
		Me.Solo4.UseVisualStyleBackColor = True
		'
		'Excl4
		'
		Me.Excl4.AutoSize = True
		Me.Excl4.Checked = True
		Me.Excl4.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl4.ForeColor = System.Drawing.Color.Navy
		Me.Excl4.Location = New System.Drawing.Point(566, 105)
		Me.Excl4.Name = "Excl4"
		Me.Excl4.Size = New System.Drawing.Size(135, 17)
		Me.Excl4.TabIndex = 128
		Me.Excl4.Text = "Excl. Staff in Force"
		Me.Excl4.UseVisualStyleBackColor = True
		'
		'Solo5
		'
		Me.Solo5.AutoSize = True
		Me.Solo5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo5.ForeColor = System.Drawing.Color.Navy
		Me.Solo5.Location = New System.Drawing.Point(836, 129)
		Me.Solo5.Name = "Solo5"
		Me.Solo5.Size = New System.Drawing.Size(95, 17)
		Me.Solo5.TabIndex = 127
		Me.Solo5.Text = "Ita suppliers"
		Me.Solo5.UseVisualStyleBackColor = True
		'
		'Solo3
		'
		Me.Solo3.AutoSize = True
		Me.Solo3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo3.ForeColor = System.Drawing.Color.Navy
		Me.Solo3.Location = New System.Drawing.Point(410, 129)
		Me.Solo3.Name = "Solo3"
		Me.Solo3.Size = New System.Drawing.Size(127, 17)
		Me.Solo3.TabIndex = 126
		Me.Solo3.Text = "Suppliers on Field"
		Me.Solo3.UseVisualStyleBackColor = True
		'
		'Solo2
		'
		Me.Solo2.AutoSize = True
		Me.Solo2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo2.ForeColor = System.Drawing.Color.Navy
		Me.Solo2.Location = New System.Drawing.Point(300, 129)
		Me.Solo2.Name = "Solo2"
		Me.Solo2.Size = New System.Drawing.Size(58, 17)
		Me.Solo2.TabIndex = 125
		Me.Solo2.Text = "Expat"
		Me.Solo2.UseVisualStyleBackColor = True
		'
		'Solo1
		'
		Me.Solo1.AutoSize = True
		Me.Solo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo1.ForeColor = System.Drawing.Color.Navy
		Me.Solo1.Location = New System.Drawing.Point(160, 129)
		Me.Solo1.Name = "Solo1"
		Me.Solo1.Size = New System.Drawing.Size(88, 17)
		Me.Solo1.TabIndex = 124
		Me.Solo1.Text = "Local Staff"
		Me.Solo1.UseVisualStyleBackColor = True
		'
		'Excl3
		'
		Me.Excl3.AutoSize = True
		Me.Excl3.Checked = True
		Me.Excl3.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl3.ForeColor = System.Drawing.Color.Navy
		Me.Excl3.Location = New System.Drawing.Point(410, 105)
		Me.Excl3.Name = "Excl3"
		Me.Excl3.Size = New System.Drawing.Size(145, 17)
		Me.Excl3.TabIndex = 123
		Me.Excl3.Text = "Excl. Local Suppliers"
		Me.Excl3.UseVisualStyleBackColor = True
		'
		'Excl2
		'
		Me.Excl2.AutoSize = True
		Me.Excl2.Checked = True
		Me.Excl2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl2.ForeColor = System.Drawing.Color.Navy
		Me.Excl2.Location = New System.Drawing.Point(300, 105)
		Me.Excl2.Name = "Excl2"
		Me.Excl2.Size = New System.Drawing.Size(90, 17)
		Me.Excl2.TabIndex = 122
		Me.Excl2.Text = "Excl. Expat"
		Me.Excl2.UseVisualStyleBackColor = True
		'
		'Excl1
		'
		Me.Excl1.AutoSize = True
		Me.Excl1.Checked = True
		Me.Excl1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl1.ForeColor = System.Drawing.Color.Navy
		Me.Excl1.Location = New System.Drawing.Point(160, 105)
		Me.Excl1.Name = "Excl1"
		Me.Excl1.Size = New System.Drawing.Size(120, 17)
		Me.Excl1.TabIndex = 121
		Me.Excl1.Text = "Excl. Local Staff"
		Me.Excl1.UseVisualStyleBackColor = True
		'
		'CheckSoloITA
		'
		Me.CheckSoloITA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CheckSoloITA.ForeColor = System.Drawing.Color.Navy
		Me.CheckSoloITA.Location = New System.Drawing.Point(160, 87)
		Me.CheckSoloITA.Name = "CheckSoloITA"
		Me.CheckSoloITA.Size = New System.Drawing.Size(102, 16)
		Me.CheckSoloITA.TabIndex = 132
		Me.CheckSoloITA.Text = "Italy only"
		Me.CheckSoloITA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CheckSoloITA.UseVisualStyleBackColor = True
		'
		'CheckSepa
		'
		Me.CheckSepa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CheckSepa.ForeColor = System.Drawing.Color.Navy
		Me.CheckSepa.Location = New System.Drawing.Point(16, 87)
		Me.CheckSepa.Name = "CheckSepa"
		Me.CheckSepa.Size = New System.Drawing.Size(110, 16)
		Me.CheckSepa.TabIndex = 133
		Me.CheckSepa.Text = "SEPA"
		Me.CheckSepa.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CheckSepa.UseVisualStyleBackColor = True
		'
		'CheckEuro
		'
		Me.CheckEuro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CheckEuro.ForeColor = System.Drawing.Color.Navy
		Me.CheckEuro.Location = New System.Drawing.Point(300, 84)
		Me.CheckEuro.Name = "CheckEuro"
		Me.CheckEuro.Size = New System.Drawing.Size(90, 16)
		Me.CheckEuro.TabIndex = 134
		Me.CheckEuro.Text = "In EUR"
		Me.CheckEuro.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CheckEuro.UseVisualStyleBackColor = True
		'
		'PagamentiEmissione
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(974, 671)
		Me.Controls.Add(Me.CheckEuro)
		Me.Controls.Add(Me.CheckSepa)
		Me.Controls.Add(Me.CheckSoloITA)
		Me.Controls.Add(Me.Solo6)
		Me.Controls.Add(Me.Excl5)
		Me.Controls.Add(Me.Excl4)
		Me.Controls.Add(Me.Solo4)
		Me.Controls.Add(Me.Excl3)
		Me.Controls.Add(Me.Excl2)
		Me.Controls.Add(Me.Solo5)
		Me.Controls.Add(Me.Excl1)
		Me.Controls.Add(Me.Solo1)
		Me.Controls.Add(Me.Valuta)
		Me.Controls.Add(Me.Solo3)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Solo2)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.CheckEstero)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.TotalePortafoglio)
		Me.Controls.Add(Me.Data)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.ImportoEmissione)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.DataCombo1)
		Me.Controls.Add(Me.lblLabels1)
		Me.Controls.Add(Me.lblLabels3)
		Me.Controls.Add(Me.lblLabels0)
		Me.Controls.Add(Me.lblLabels2)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PagamentiEmissione"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame2.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
