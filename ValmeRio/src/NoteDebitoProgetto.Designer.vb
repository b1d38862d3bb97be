<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteDebitoProgetto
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
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents DataEmissione As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents ImponibileForfait As System.Windows.Forms.TextBox
	Public WithEvents QuotaForfait As System.Windows.Forms.TextBox
	Public WithEvents ImportoForfait As System.Windows.Forms.TextBox
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
	Public WithEvents DCInterim As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Clabel As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NoteDebitoProgetto))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command2 = New System.Windows.Forms.Button()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.DataEmissione = New System.Windows.Forms.TextBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Ref_Nr = New System.Windows.Forms.TextBox()
		Me.ImponibileForfait = New System.Windows.Forms.TextBox()
		Me.QuotaForfait = New System.Windows.Forms.TextBox()
		Me.ImportoForfait = New System.Windows.Forms.TextBox()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.DataFine = New System.Windows.Forms.TextBox()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.DataGrid2 = New System.Windows.Forms.DataGridView()
		Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
		Me.DCInterim = New System.Windows.Forms.ComboBox()
		Me.DCBItem = New System.Windows.Forms.ComboBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Clabel = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(1042, 630)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(142, 70)
		Me.Command2.TabIndex = 11
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command2, "Memorizza le Note di Debito da emettere per il Progetto selezionato")
		Me.Command2.UseVisualStyleBackColor = False
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(1, 532)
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
		Me.DataGrid1.Size = New System.Drawing.Size(268, 169)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 18
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'DataEmissione
		'
		Me.DataEmissione.AcceptsReturn = True
		Me.DataEmissione.BackColor = System.Drawing.Color.White
		Me.DataEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataEmissione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataEmissione.Location = New System.Drawing.Point(708, 41)
		Me.DataEmissione.Margin = New System.Windows.Forms.Padding(4)
		Me.DataEmissione.MaxLength = 0
		Me.DataEmissione.Name = "DataEmissione"
		Me.DataEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataEmissione.Size = New System.Drawing.Size(96, 20)
		Me.DataEmissione.TabIndex = 2
		Me.DataEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(1192, 553)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(142, 70)
		Me.Command1.TabIndex = 24
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Ref_Nr
		'
		Me.Ref_Nr.AcceptsReturn = True
		Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
		Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Ref_Nr.Location = New System.Drawing.Point(396, 599)
		Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
		Me.Ref_Nr.MaxLength = 0
		Me.Ref_Nr.Name = "Ref_Nr"
		Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ref_Nr.Size = New System.Drawing.Size(565, 20)
		Me.Ref_Nr.TabIndex = 8
		'
		'ImponibileForfait
		'
		Me.ImponibileForfait.AcceptsReturn = True
		Me.ImponibileForfait.BackColor = System.Drawing.SystemColors.Window
		Me.ImponibileForfait.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ImponibileForfait.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ImponibileForfait.Location = New System.Drawing.Point(599, 571)
		Me.ImponibileForfait.Margin = New System.Windows.Forms.Padding(4)
		Me.ImponibileForfait.MaxLength = 0
		Me.ImponibileForfait.Name = "ImponibileForfait"
		Me.ImponibileForfait.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImponibileForfait.Size = New System.Drawing.Size(117, 20)
		Me.ImponibileForfait.TabIndex = 6
		Me.ImponibileForfait.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'QuotaForfait
		'
		Me.QuotaForfait.AcceptsReturn = True
		Me.QuotaForfait.BackColor = System.Drawing.Color.White
		Me.QuotaForfait.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.QuotaForfait.ForeColor = System.Drawing.SystemColors.WindowText
		Me.QuotaForfait.Location = New System.Drawing.Point(396, 571)
		Me.QuotaForfait.Margin = New System.Windows.Forms.Padding(4)
		Me.QuotaForfait.MaxLength = 0
		Me.QuotaForfait.Name = "QuotaForfait"
		Me.QuotaForfait.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.QuotaForfait.Size = New System.Drawing.Size(53, 20)
		Me.QuotaForfait.TabIndex = 5
		Me.QuotaForfait.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ImportoForfait
		'
		Me.ImportoForfait.AcceptsReturn = True
		Me.ImportoForfait.BackColor = System.Drawing.SystemColors.Window
		Me.ImportoForfait.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ImportoForfait.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ImportoForfait.Location = New System.Drawing.Point(844, 571)
		Me.ImportoForfait.Margin = New System.Windows.Forms.Padding(4)
		Me.ImportoForfait.MaxLength = 0
		Me.ImportoForfait.Name = "ImportoForfait"
		Me.ImportoForfait.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImportoForfait.Size = New System.Drawing.Size(117, 20)
		Me.ImportoForfait.TabIndex = 7
		Me.ImportoForfait.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataFine
		'
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.Color.White
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(119, 41)
		Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(96, 20)
		Me.DataFine.TabIndex = 0
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(1192, 631)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(142, 70)
		Me.Command3.TabIndex = 12
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command8.Location = New System.Drawing.Point(1042, 552)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(142, 70)
		Me.Command8.TabIndex = 10
		Me.Command8.Text = "Group Dates"
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command8.UseVisualStyleBackColor = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(812, 40)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(516, 10)
		Me.ProgressBar1.TabIndex = 13
		Me.ProgressBar1.Visible = False
		'
		'DataGrid2
		'
		Me.DataGrid2.AllowUserToAddRows = False
		Me.DataGrid2.AllowUserToDeleteRows = False
		Me.DataGrid2.AllowUserToOrderColumns = True
		Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(1, 69)
		Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.ReadOnly = True
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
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
		Me.DataGrid2.Size = New System.Drawing.Size(1333, 455)
		Me.DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 14
		Me.DataGrid2.TabStop = False
		Me.DataGrid2.VirtualMode = True
		'
		'ProgressBar2
		'
		Me.ProgressBar2.Location = New System.Drawing.Point(812, 48)
		Me.ProgressBar2.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar2.Maximum = 10000
		Me.ProgressBar2.Name = "ProgressBar2"
		Me.ProgressBar2.Size = New System.Drawing.Size(516, 10)
		Me.ProgressBar2.TabIndex = 15
		Me.ProgressBar2.Visible = False
		'
		'DCInterim
		'
		Me.DCInterim.FormattingEnabled = True
		Me.DCInterim.Location = New System.Drawing.Point(483, 40)
		Me.DCInterim.Margin = New System.Windows.Forms.Padding(4)
		Me.DCInterim.Name = "DCInterim"
		Me.DCInterim.Size = New System.Drawing.Size(105, 21)
		Me.DCInterim.TabIndex = 1
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(395, 540)
		Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(337, 21)
		Me.DCBItem.TabIndex = 3
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(596, 42)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(119, 21)
		Me.Label3.TabIndex = 25
		Me.Label3.Text = "Date of Issue"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(279, 542)
		Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(108, 21)
		Me.Label10.TabIndex = 23
		Me.Label10.Text = "Budget Item"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(279, 601)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(108, 21)
		Me.Label6.TabIndex = 22
		Me.Label6.Text = "Description"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(460, 572)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(172, 21)
		Me.Label4.TabIndex = 21
		Me.Label4.Text = "Ratable Forfait"
		'
		'Clabel
		'
		Me.Clabel.BackColor = System.Drawing.SystemColors.Control
		Me.Clabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.Clabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Clabel.Location = New System.Drawing.Point(279, 572)
		Me.Clabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Clabel.Name = "Clabel"
		Me.Clabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Clabel.Size = New System.Drawing.Size(108, 21)
		Me.Clabel.TabIndex = 20
		Me.Clabel.Text = "Rate - Forfait"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(727, 572)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(119, 21)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "Amount Forfait"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(1, 42)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(119, 21)
		Me.Label2.TabIndex = 17
		Me.Label2.Text = "Until date:"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(225, 42)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(300, 21)
		Me.Label1.TabIndex = 16
		Me.Label1.Text = "Reporting Periods (Report Date)"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-9, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1375, 31)
		Me.Label21.TabIndex = 9
		Me.Label21.Text = "Debit notes Project"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'NoteDebitoProgetto
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1341, 714)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.DataEmissione)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Ref_Nr)
		Me.Controls.Add(Me.ImponibileForfait)
		Me.Controls.Add(Me.QuotaForfait)
		Me.Controls.Add(Me.ImportoForfait)
		Me.Controls.Add(Me.DataFine)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.DataGrid2)
		Me.Controls.Add(Me.ProgressBar2)
		Me.Controls.Add(Me.DCInterim)
		Me.Controls.Add(Me.DCBItem)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Clabel)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "NoteDebitoProgetto"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
