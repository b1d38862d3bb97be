Partial Friend Class ScadenziariRegistrazionePagamenti
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScadenziariRegistrazionePagamenti))
		Dim DataGrid2_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGrid2_RowsDefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGrid2_RowHeadersDefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGrid1_ColumnHeadersDefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGrid1_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGrid1_RowHeadersDefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command8 = New System.Windows.Forms.Button
		Me.TotalePagamento = New System.Windows.Forms.TextBox
		Me.Command7 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Nome = New System.Windows.Forms.TextBox
		Me.DataScadenza = New System.Windows.Forms.TextBox
		Me.Check1 = New System.Windows.Forms.CheckBox
		Me.Ref_Nr = New System.Windows.Forms.TextBox
		Me.Iddata = New System.Windows.Forms.TextBox
		Me.Data_report = New System.Windows.Forms.TextBox
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.DataGrid2 = New System.Windows.Forms.DataGridView
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.Button2 = New System.Windows.Forms.Button
		Me.Excl1 = New System.Windows.Forms.CheckBox
		Me.Excl2 = New System.Windows.Forms.CheckBox
		Me.Excl3 = New System.Windows.Forms.CheckBox
		Me.Solo3 = New System.Windows.Forms.CheckBox
		Me.Solo2 = New System.Windows.Forms.CheckBox
		Me.Solo1 = New System.Windows.Forms.CheckBox
		Me.Solo5 = New System.Windows.Forms.CheckBox
		Me.Excl4 = New System.Windows.Forms.CheckBox
		Me.Solo4 = New System.Windows.Forms.CheckBox
		Me.Excl5 = New System.Windows.Forms.CheckBox
		Me.Solo6 = New System.Windows.Forms.CheckBox
		Me.Frame1.SuspendLayout()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(1057, 749)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(121, 57)
		Me.Command8.TabIndex = 25
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		'
		'TotalePagamento
		'
		Me.TotalePagamento.AcceptsReturn = True
		Me.TotalePagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TotalePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotalePagamento.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotalePagamento.Location = New System.Drawing.Point(706, 786)
		Me.TotalePagamento.Margin = New System.Windows.Forms.Padding(4)
		Me.TotalePagamento.MaxLength = 0
		Me.TotalePagamento.Name = "TotalePagamento"
		Me.TotalePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotalePagamento.Size = New System.Drawing.Size(127, 20)
		Me.TotalePagamento.TabIndex = 13
		Me.TotalePagamento.TabStop = False
		Me.TotalePagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(1307, 749)
		Me.Command7.Margin = New System.Windows.Forms.Padding(4)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(121, 57)
		Me.Command7.TabIndex = 10
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(1182, 749)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(121, 57)
		Me.Command1.TabIndex = 8
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Nome)
		Me.Frame1.Controls.Add(Me.DataScadenza)
		Me.Frame1.Controls.Add(Me.Check1)
		Me.Frame1.Controls.Add(Me.Ref_Nr)
		Me.Frame1.Controls.Add(Me.Iddata)
		Me.Frame1.Controls.Add(Me.Data_report)
		Me.Frame1.Controls.Add(Me.DCBItem)
		Me.Frame1.Controls.Add(Me.Label10)
		Me.Frame1.Controls.Add(Me.Label9)
		Me.Frame1.Controls.Add(Me.Label8)
		Me.Frame1.Controls.Add(Me.ProgressBar1)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 31)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(1345, 80)
		Me.Frame1.TabIndex = 5
		Me.Frame1.TabStop = False
		'
		'Nome
		'
		Me.Nome.AcceptsReturn = True
		Me.Nome.BackColor = System.Drawing.SystemColors.Window
		Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome.Location = New System.Drawing.Point(670, 12)
		Me.Nome.Margin = New System.Windows.Forms.Padding(4)
		Me.Nome.MaxLength = 0
		Me.Nome.Name = "Nome"
		Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome.Size = New System.Drawing.Size(437, 20)
		Me.Nome.TabIndex = 26
		'
		'DataScadenza
		'
		Me.DataScadenza.AcceptsReturn = True
		Me.DataScadenza.BackColor = System.Drawing.SystemColors.Window
		Me.DataScadenza.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataScadenza.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataScadenza.Location = New System.Drawing.Point(140, 11)
		Me.DataScadenza.Margin = New System.Windows.Forms.Padding(4)
		Me.DataScadenza.MaxLength = 0
		Me.DataScadenza.Name = "DataScadenza"
		Me.DataScadenza.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataScadenza.Size = New System.Drawing.Size(79, 20)
		Me.DataScadenza.TabIndex = 0
		'
		'Check1
		'
		Me.Check1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Check1.Checked = True
		Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.Location = New System.Drawing.Point(511, 13)
		Me.Check1.Margin = New System.Windows.Forms.Padding(4)
		Me.Check1.Name = "Check1"
		Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check1.Size = New System.Drawing.Size(23, 18)
		Me.Check1.TabIndex = 16
		Me.Check1.UseVisualStyleBackColor = False
		'
		'Ref_Nr
		'
		Me.Ref_Nr.AcceptsReturn = True
		Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
		Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Ref_Nr.Location = New System.Drawing.Point(818, 35)
		Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
		Me.Ref_Nr.MaxLength = 0
		Me.Ref_Nr.Name = "Ref_Nr"
		Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ref_Nr.Size = New System.Drawing.Size(245, 20)
		Me.Ref_Nr.TabIndex = 4
		'
		'Iddata
		'
		Me.Iddata.AcceptsReturn = True
		Me.Iddata.BackColor = System.Drawing.SystemColors.Window
		Me.Iddata.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iddata.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iddata.Location = New System.Drawing.Point(348, 11)
		Me.Iddata.Margin = New System.Windows.Forms.Padding(4)
		Me.Iddata.MaxLength = 0
		Me.Iddata.Name = "Iddata"
		Me.Iddata.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iddata.Size = New System.Drawing.Size(79, 20)
		Me.Iddata.TabIndex = 1
		'
		'Data_report
		'
		Me.Data_report.AcceptsReturn = True
		Me.Data_report.BackColor = System.Drawing.SystemColors.Window
		Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data_report.Location = New System.Drawing.Point(140, 35)
		Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
		Me.Data_report.MaxLength = 0
		Me.Data_report.Name = "Data_report"
		Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data_report.Size = New System.Drawing.Size(79, 20)
		Me.Data_report.TabIndex = 2
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(402, 35)
		Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(345, 21)
		Me.DCBItem.TabIndex = 3
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(553, 15)
		Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(119, 15)
		Me.Label10.TabIndex = 27
		Me.Label10.Text = "Company Name"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(219, 14)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(129, 15)
		Me.Label9.TabIndex = 23
		Me.Label9.Text = "Payment Date"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.White
		Me.Label8.Location = New System.Drawing.Point(435, 13)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(76, 18)
		Me.Label8.TabIndex = 17
		Me.Label8.Text = "Group"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(13, 60)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(1322, 9)
		Me.ProgressBar1.TabIndex = 24
		Me.ProgressBar1.Visible = False
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(747, 38)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(71, 15)
		Me.Label6.TabIndex = 12
		Me.Label6.Text = "Ref nr"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(11, 38)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(129, 15)
		Me.Label4.TabIndex = 11
		Me.Label4.Text = "Report Date"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(219, 38)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(183, 15)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "Bank to charge"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 14)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(129, 15)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Due Date"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'DataGrid2
		'
		Me.DataGrid2.AllowUserToAddRows = False
		Me.DataGrid2.AllowUserToDeleteRows = False
		Me.DataGrid2.AllowUserToOrderColumns = True
		Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGrid2_DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGrid2_DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
		DataGrid2_DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGrid2_DefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
		DataGrid2_DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGrid2_DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGrid2_DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGrid2_DefaultCellStyle
		DataGrid2_RowsDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGrid2_RowsDefaultCellStyle.BackColor = System.Drawing.SystemColors.Window
		DataGrid2_RowsDefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGrid2_RowsDefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
		DataGrid2_RowsDefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGrid2_RowsDefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGrid2_RowsDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid2.DefaultCellStyle = DataGrid2_RowsDefaultCellStyle
		Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(3, 687)
		Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.ReadOnly = True
		DataGrid2_RowHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGrid2_RowHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
		DataGrid2_RowHeadersDefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGrid2_RowHeadersDefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
		DataGrid2_RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGrid2_RowHeadersDefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGrid2_RowHeadersDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowHeadersDefaultCellStyle = DataGrid2_RowHeadersDefaultCellStyle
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
		Me.DataGrid2.Size = New System.Drawing.Size(695, 119)
		Me.DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 15
		Me.DataGrid2.TabStop = False
		Me.DataGrid2.VirtualMode = True
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(706, 765)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(127, 21)
		Me.Label5.TabIndex = 14
		Me.Label5.Text = "Total Payment"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-61, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1556, 31)
		Me.Label21.TabIndex = 9
		Me.Label21.Text = "Payment from Scheduled Payments"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		DataGrid1_ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGrid1_ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
		DataGrid1_ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGrid1_ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
		DataGrid1_ColumnHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGrid1_ColumnHeadersDefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGrid1_ColumnHeadersDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGrid1_ColumnHeadersDefaultCellStyle
		Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		DataGrid1_DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGrid1_DefaultCellStyle.BackColor = System.Drawing.SystemColors.Window
		DataGrid1_DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGrid1_DefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
		DataGrid1_DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGrid1_DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGrid1_DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid1.DefaultCellStyle = DataGrid1_DefaultCellStyle
		Me.DataGrid1.Location = New System.Drawing.Point(4, 147)
		Me.DataGrid1.Name = "DataGrid1"
		DataGrid1_RowHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGrid1_RowHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
		DataGrid1_RowHeadersDefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGrid1_RowHeadersDefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
		DataGrid1_RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGrid1_RowHeadersDefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGrid1_RowHeadersDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowHeadersDefaultCellStyle = DataGrid1_RowHeadersDefaultCellStyle
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowTemplate.Height = 18
		Me.DataGrid1.Size = New System.Drawing.Size(1426, 533)
		Me.DataGrid1.TabIndex = 97
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.Control
		Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
		Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button2.Location = New System.Drawing.Point(929, 749)
		Me.Button2.Name = "Button2"
		Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button2.Size = New System.Drawing.Size(121, 57)
		Me.Button2.TabIndex = 98
		Me.Button2.Text = "Ledger"
		Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button2.UseVisualStyleBackColor = False
		'
		'Excl1
		'
		Me.Excl1.AutoSize = True
		Me.Excl1.Checked = True
		Me.Excl1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl1.ForeColor = System.Drawing.Color.Navy
		Me.Excl1.Location = New System.Drawing.Point(17, 118)
		Me.Excl1.Name = "Excl1"
		Me.Excl1.Size = New System.Drawing.Size(120, 17)
		Me.Excl1.TabIndex = 99
		Me.Excl1.Text = "Excl. Local Staff"
		Me.Excl1.UseVisualStyleBackColor = True
		'
		'Excl2
		'
		Me.Excl2.AutoSize = True
		Me.Excl2.Checked = True
		Me.Excl2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl2.ForeColor = System.Drawing.Color.Navy
		Me.Excl2.Location = New System.Drawing.Point(157, 118)
		Me.Excl2.Name = "Excl2"
		Me.Excl2.Size = New System.Drawing.Size(90, 17)
		Me.Excl2.TabIndex = 100
		Me.Excl2.Text = "Excl. Expat"
		Me.Excl2.UseVisualStyleBackColor = True
		'
		'Excl3
		'
		Me.Excl3.AutoSize = True
		Me.Excl3.Checked = True
		Me.Excl3.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl3.ForeColor = System.Drawing.Color.Navy
		Me.Excl3.Location = New System.Drawing.Point(267, 118)
		Me.Excl3.Name = "Excl3"
		Me.Excl3.Size = New System.Drawing.Size(145, 17)
		Me.Excl3.TabIndex = 101
		Me.Excl3.Text = "Excl. Local Suppliers"
		Me.Excl3.UseVisualStyleBackColor = True
		'
		'Solo3
		'
		Me.Solo3.AutoSize = True
		Me.Solo3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo3.ForeColor = System.Drawing.Color.Navy
		Me.Solo3.Location = New System.Drawing.Point(1111, 118)
		Me.Solo3.Name = "Solo3"
		Me.Solo3.Size = New System.Drawing.Size(127, 17)
		Me.Solo3.TabIndex = 104
		Me.Solo3.Text = "Suppliers on Field"
		Me.Solo3.UseVisualStyleBackColor = True
		'
		'Solo2
		'
		Me.Solo2.AutoSize = True
		Me.Solo2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo2.ForeColor = System.Drawing.Color.Navy
		Me.Solo2.Location = New System.Drawing.Point(926, 118)
		Me.Solo2.Name = "Solo2"
		Me.Solo2.Size = New System.Drawing.Size(58, 17)
		Me.Solo2.TabIndex = 103
		Me.Solo2.Text = "Expat"
		Me.Solo2.UseVisualStyleBackColor = True
		'
		'Solo1
		'
		Me.Solo1.AutoSize = True
		Me.Solo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo1.ForeColor = System.Drawing.Color.Navy
		Me.Solo1.Location = New System.Drawing.Point(818, 118)
		Me.Solo1.Name = "Solo1"
		Me.Solo1.Size = New System.Drawing.Size(88, 17)
		Me.Solo1.TabIndex = 102
		Me.Solo1.Text = "Local Staff"
		Me.Solo1.UseVisualStyleBackColor = True
		'
		'Solo5
		'
		Me.Solo5.AutoSize = True
		Me.Solo5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo5.ForeColor = System.Drawing.Color.Navy
		Me.Solo5.Location = New System.Drawing.Point(711, 118)
		Me.Solo5.Name = "Solo5"
		Me.Solo5.Size = New System.Drawing.Size(95, 17)
		Me.Solo5.TabIndex = 105
		Me.Solo5.Text = "Ita suppliers"
		Me.Solo5.UseVisualStyleBackColor = True
		'
		'Excl4
		'
		Me.Excl4.AutoSize = True
		Me.Excl4.Checked = True
		Me.Excl4.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl4.ForeColor = System.Drawing.Color.Navy
		Me.Excl4.Location = New System.Drawing.Point(423, 118)
		Me.Excl4.Name = "Excl4"
		Me.Excl4.Size = New System.Drawing.Size(135, 17)
		Me.Excl4.TabIndex = 106
		Me.Excl4.Text = "Excl. Staff in Force"
		Me.Excl4.UseVisualStyleBackColor = True
		'
		'Solo4
		'
		Me.Solo4.AutoSize = True
		Me.Solo4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo4.ForeColor = System.Drawing.Color.Navy
		Me.Solo4.Location = New System.Drawing.Point(1004, 118)
		Me.Solo4.Name = "Solo4"
		Me.Solo4.Size = New System.Drawing.Size(53, 17)
		Me.Solo4.TabIndex = 107
		Me.Solo4.Text = "Staff"
		Me.Solo4.UseVisualStyleBackColor = True
		'
		'Excl5
		'
		Me.Excl5.AutoSize = True
		Me.Excl5.Checked = True
		Me.Excl5.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Excl5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Excl5.ForeColor = System.Drawing.Color.Navy
		Me.Excl5.Location = New System.Drawing.Point(562, 118)
		Me.Excl5.Name = "Excl5"
		Me.Excl5.Size = New System.Drawing.Size(85, 17)
		Me.Excl5.TabIndex = 108
		Me.Excl5.Text = "Excl. Staff"
		Me.Excl5.UseVisualStyleBackColor = True
		'
		'Solo6
		'
		Me.Solo6.AutoSize = True
		Me.Solo6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Solo6.ForeColor = System.Drawing.Color.Navy
		Me.Solo6.Location = New System.Drawing.Point(1235, 118)
		Me.Solo6.Name = "Solo6"
		Me.Solo6.Size = New System.Drawing.Size(53, 17)
		Me.Solo6.TabIndex = 109
		Me.Solo6.Text = "Staff"
		Me.Solo6.UseVisualStyleBackColor = True
		'
		'ScadenziariRegistrazionePagamenti
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1434, 807)
		Me.Controls.Add(Me.Solo6)
		Me.Controls.Add(Me.Excl5)
		Me.Controls.Add(Me.Solo4)
		Me.Controls.Add(Me.Excl4)
		Me.Controls.Add(Me.Solo5)
		Me.Controls.Add(Me.Solo3)
		Me.Controls.Add(Me.Solo2)
		Me.Controls.Add(Me.Solo1)
		Me.Controls.Add(Me.Excl3)
		Me.Controls.Add(Me.Excl2)
		Me.Controls.Add(Me.Excl1)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.TotalePagamento)
		Me.Controls.Add(Me.Command7)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.DataGrid2)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "ScadenziariRegistrazionePagamenti"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
