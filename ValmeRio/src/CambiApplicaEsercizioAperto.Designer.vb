<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambiApplicaEsercizioAperto
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
	
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()
	End Sub
	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command35 As System.Windows.Forms.Button
	Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DataGridMiss As System.Windows.Forms.DataGridView
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  Non modificarla nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambiApplicaEsercizioAperto))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command35 = New System.Windows.Forms.Button
		Me.Label25 = New System.Windows.Forms.Label
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.DataGridMiss = New System.Windows.Forms.DataGridView
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.DataGridMissR = New System.Windows.Forms.DataGridView
		Me.Inizio = New System.Windows.Forms.TextBox
		Me.Fine = New System.Windows.Forms.TextBox
		Me.CheckGr = New System.Windows.Forms.CheckBox
		Me.Label29 = New System.Windows.Forms.Label
		Me.Command24 = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.Command2 = New System.Windows.Forms.Button
		Me.DCSede = New System.Windows.Forms.ComboBox
		Me.Label15 = New System.Windows.Forms.Label
		Me.MinDocDate = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.LastDocDate = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.LastReportDate = New System.Windows.Forms.TextBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.MinReportDate = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.LastDate = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.MinDate = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		CType(Me.DataGridMiss, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGridMissR, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(782, 37)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(103, 50)
		Me.Command1.TabIndex = 6
		Me.Command1.Text = "Convert Bookkeeping"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command35
		'
		Me.Command35.BackColor = System.Drawing.SystemColors.Control
		Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
		Me.Command35.Location = New System.Drawing.Point(885, 37)
		Me.Command35.Name = "Command35"
		Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command35.Size = New System.Drawing.Size(103, 50)
		Me.Command35.TabIndex = 5
		Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command35.UseVisualStyleBackColor = False
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(-134, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(1258, 33)
		Me.Label25.TabIndex = 8
		Me.Label25.Text = "Apply Echange Rate"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'OpenFileDialog1
		'
		Me.OpenFileDialog1.FileName = "OpenFileDialog1"
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(15, 93)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(970, 9)
		Me.ProgressBar1.TabIndex = 31
		Me.ProgressBar1.Visible = False
		'
		'DataGridMiss
		'
		Me.DataGridMiss.AllowUserToAddRows = False
		Me.DataGridMiss.AllowUserToDeleteRows = False
		Me.DataGridMiss.AllowUserToOrderColumns = True
		Me.DataGridMiss.BackgroundColor = System.Drawing.Color.Moccasin
		Me.DataGridMiss.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		Me.DataGridMiss.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridMiss.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		Me.DataGridMiss.ColumnHeadersHeight = 60
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGridMiss.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGridMiss.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGridMiss.Location = New System.Drawing.Point(10, 161)
		Me.DataGridMiss.Name = "DataGridMiss"
		Me.DataGridMiss.ReadOnly = True
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridMiss.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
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
		Me.DataGridMiss.Size = New System.Drawing.Size(970, 254)
		Me.DataGridMiss.StandardTab = True
		Me.DataGridMiss.TabIndex = 8
		Me.DataGridMiss.TabStop = False
		Me.DataGridMiss.VirtualMode = True
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(10, 143)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(478, 15)
		Me.Label9.TabIndex = 34
		Me.Label9.Text = "Missing Rates - DoubleClick to access the rates, <Ctrl> + P to update the project"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(12, 36)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(152, 15)
		Me.Label10.TabIndex = 37
		Me.Label10.Text = "Start             End"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label2
		'
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(283, 70)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(292, 15)
		Me.Label2.TabIndex = 38
		Me.Label2.Text = "Waiting"
		'
		'DataGridMissR
		'
		Me.DataGridMissR.AllowUserToAddRows = False
		Me.DataGridMissR.AllowUserToDeleteRows = False
		Me.DataGridMissR.AllowUserToOrderColumns = True
		Me.DataGridMissR.BackgroundColor = System.Drawing.Color.Moccasin
		Me.DataGridMissR.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		Me.DataGridMissR.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridMissR.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
		Me.DataGridMissR.ColumnHeadersHeight = 60
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGridMissR.DefaultCellStyle = DataGridViewCellStyle5
		Me.DataGridMissR.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGridMissR.Location = New System.Drawing.Point(10, 421)
		Me.DataGridMissR.Name = "DataGridMissR"
		Me.DataGridMissR.ReadOnly = True
		DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridMissR.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
		Me.DataGridMissR.RowHeadersWidth = 20
		Me.DataGridMissR.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.Moccasin
		Me.DataGridMissR.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGridMissR.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGridMissR.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGridMissR.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridMissR.RowTemplate.Height = 18
		Me.DataGridMissR.RowTemplate.ReadOnly = True
		Me.DataGridMissR.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridMissR.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGridMissR.ShowCellErrors = False
		Me.DataGridMissR.ShowEditingIcon = False
		Me.DataGridMissR.ShowRowErrors = False
		Me.DataGridMissR.Size = New System.Drawing.Size(970, 239)
		Me.DataGridMissR.StandardTab = True
		Me.DataGridMissR.TabIndex = 9
		Me.DataGridMissR.TabStop = False
		Me.DataGridMissR.VirtualMode = True
		'
		'Inizio
		'
		Me.Inizio.AcceptsReturn = True
		Me.Inizio.BackColor = System.Drawing.SystemColors.Window
		Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Inizio.Location = New System.Drawing.Point(15, 50)
		Me.Inizio.MaxLength = 0
		Me.Inizio.Name = "Inizio"
		Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Inizio.Size = New System.Drawing.Size(73, 20)
		Me.Inizio.TabIndex = 0
		'
		'Fine
		'
		Me.Fine.AcceptsReturn = True
		Me.Fine.BackColor = System.Drawing.SystemColors.Window
		Me.Fine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Fine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Fine.Location = New System.Drawing.Point(88, 50)
		Me.Fine.MaxLength = 0
		Me.Fine.Name = "Fine"
		Me.Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Fine.Size = New System.Drawing.Size(73, 20)
		Me.Fine.TabIndex = 1
		Me.Fine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'CheckGr
		'
		Me.CheckGr.BackColor = System.Drawing.SystemColors.Control
		Me.CheckGr.Checked = True
		Me.CheckGr.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CheckGr.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckGr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckGr.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CheckGr.Location = New System.Drawing.Point(262, 52)
		Me.CheckGr.Margin = New System.Windows.Forms.Padding(4)
		Me.CheckGr.Name = "CheckGr"
		Me.CheckGr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckGr.Size = New System.Drawing.Size(19, 18)
		Me.CheckGr.TabIndex = 188
		Me.CheckGr.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CheckGr.UseVisualStyleBackColor = False
		'
		'Label29
		'
		Me.Label29.BackColor = System.Drawing.SystemColors.Control
		Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label29.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Label29.Location = New System.Drawing.Point(162, 53)
		Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label29.Name = "Label29"
		Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label29.Size = New System.Drawing.Size(99, 15)
		Me.Label29.TabIndex = 4
		Me.Label29.Text = "Group Values"
		Me.Label29.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Command24
		'
		Me.Command24.BackColor = System.Drawing.SystemColors.Control
		Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
		Me.Command24.Location = New System.Drawing.Point(679, 37)
		Me.Command24.Margin = New System.Windows.Forms.Padding(4)
		Me.Command24.Name = "Command24"
		Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command24.Size = New System.Drawing.Size(103, 50)
		Me.Command24.TabIndex = 7
		Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command24.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(282, 55)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(292, 15)
		Me.Label1.TabIndex = 191
		Me.Label1.Text = "Waiting"
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(576, 37)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(103, 50)
		Me.Command2.TabIndex = 3
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'DCSede
		'
		Me.DCSede.FormattingEnabled = True
		Me.DCSede.Location = New System.Drawing.Point(88, 71)
		Me.DCSede.Margin = New System.Windows.Forms.Padding(4)
		Me.DCSede.Name = "DCSede"
		Me.DCSede.Size = New System.Drawing.Size(153, 21)
		Me.DCSede.TabIndex = 2
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label15.Location = New System.Drawing.Point(15, 74)
		Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label15.Name = "Label15"
		Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label15.Size = New System.Drawing.Size(71, 15)
		Me.Label15.TabIndex = 194
		Me.Label15.Text = "Branch"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'MinDocDate
		'
		Me.MinDocDate.AcceptsReturn = True
		Me.MinDocDate.BackColor = System.Drawing.SystemColors.InactiveCaption
		Me.MinDocDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.MinDocDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MinDocDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.MinDocDate.Location = New System.Drawing.Point(494, 135)
		Me.MinDocDate.MaxLength = 0
		Me.MinDocDate.Name = "MinDocDate"
		Me.MinDocDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MinDocDate.Size = New System.Drawing.Size(81, 20)
		Me.MinDocDate.TabIndex = 195
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(494, 105)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(81, 27)
		Me.Label3.TabIndex = 196
		Me.Label3.Text = "1St Doc Date"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'LastDocDate
		'
		Me.LastDocDate.AcceptsReturn = True
		Me.LastDocDate.BackColor = System.Drawing.SystemColors.InactiveCaption
		Me.LastDocDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.LastDocDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LastDocDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LastDocDate.Location = New System.Drawing.Point(575, 135)
		Me.LastDocDate.MaxLength = 0
		Me.LastDocDate.Name = "LastDocDate"
		Me.LastDocDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LastDocDate.Size = New System.Drawing.Size(81, 20)
		Me.LastDocDate.TabIndex = 197
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(575, 105)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(81, 27)
		Me.Label4.TabIndex = 198
		Me.Label4.Text = "Last Doc Date"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'LastReportDate
		'
		Me.LastReportDate.AcceptsReturn = True
		Me.LastReportDate.BackColor = System.Drawing.SystemColors.InactiveCaption
		Me.LastReportDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.LastReportDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LastReportDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LastReportDate.Location = New System.Drawing.Point(737, 135)
		Me.LastReportDate.MaxLength = 0
		Me.LastReportDate.Name = "LastReportDate"
		Me.LastReportDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LastReportDate.Size = New System.Drawing.Size(81, 20)
		Me.LastReportDate.TabIndex = 201
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(737, 105)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(81, 27)
		Me.Label6.TabIndex = 202
		Me.Label6.Text = "Last Report Date"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'MinReportDate
		'
		Me.MinReportDate.AcceptsReturn = True
		Me.MinReportDate.BackColor = System.Drawing.SystemColors.InactiveCaption
		Me.MinReportDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.MinReportDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MinReportDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.MinReportDate.Location = New System.Drawing.Point(656, 135)
		Me.MinReportDate.MaxLength = 0
		Me.MinReportDate.Name = "MinReportDate"
		Me.MinReportDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MinReportDate.Size = New System.Drawing.Size(81, 20)
		Me.MinReportDate.TabIndex = 199
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(656, 105)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(81, 27)
		Me.Label5.TabIndex = 200
		Me.Label5.Text = "1St Report Date"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'LastDate
		'
		Me.LastDate.AcceptsReturn = True
		Me.LastDate.BackColor = System.Drawing.SystemColors.InactiveCaption
		Me.LastDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.LastDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LastDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LastDate.Location = New System.Drawing.Point(899, 135)
		Me.LastDate.MaxLength = 0
		Me.LastDate.Name = "LastDate"
		Me.LastDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LastDate.Size = New System.Drawing.Size(81, 20)
		Me.LastDate.TabIndex = 205
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(818, 105)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(81, 27)
		Me.Label7.TabIndex = 206
		Me.Label7.Text = "1St  Date"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'MinDate
		'
		Me.MinDate.AcceptsReturn = True
		Me.MinDate.BackColor = System.Drawing.SystemColors.InactiveCaption
		Me.MinDate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.MinDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MinDate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.MinDate.Location = New System.Drawing.Point(818, 135)
		Me.MinDate.MaxLength = 0
		Me.MinDate.Name = "MinDate"
		Me.MinDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MinDate.Size = New System.Drawing.Size(81, 20)
		Me.MinDate.TabIndex = 203
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(899, 105)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(81, 27)
		Me.Label8.TabIndex = 204
		Me.Label8.Text = "Last Date"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CambiApplicaEsercizioAperto
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(990, 664)
		Me.Controls.Add(Me.LastDate)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.MinDate)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.LastReportDate)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.MinReportDate)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.LastDocDate)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.MinDocDate)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.DCSede)
		Me.Controls.Add(Me.Label15)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Command24)
		Me.Controls.Add(Me.CheckGr)
		Me.Controls.Add(Me.Label29)
		Me.Controls.Add(Me.Inizio)
		Me.Controls.Add(Me.Fine)
		Me.Controls.Add(Me.DataGridMissR)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.DataGridMiss)
		Me.Controls.Add(Me.Label25)
		Me.Controls.Add(Me.Command35)
		Me.Controls.Add(Me.Command1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "CambiApplicaEsercizioAperto"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.DataGridMiss, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGridMissR, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents DataGridMissR As System.Windows.Forms.DataGridView
	Public WithEvents Inizio As System.Windows.Forms.TextBox
	Public WithEvents Fine As System.Windows.Forms.TextBox
	Public WithEvents CheckGr As System.Windows.Forms.CheckBox
	Public WithEvents Label29 As System.Windows.Forms.Label
	Public WithEvents Command24 As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents DCSede As System.Windows.Forms.ComboBox
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents MinDocDate As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents LastDocDate As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents LastReportDate As System.Windows.Forms.TextBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents MinReportDate As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents LastDate As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents MinDate As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
#End Region 
End Class
