<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BusteRegistrazionePagamenti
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
	Public WithEvents TotalePagamento As System.Windows.Forms.TextBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents Iddata As System.Windows.Forms.TextBox
	Public WithEvents Data_report As System.Windows.Forms.TextBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Pagamenti As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BusteRegistrazionePagamenti))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.TotalePagamento = New System.Windows.Forms.TextBox()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Ref_Nr = New System.Windows.Forms.TextBox()
		Me.Iddata = New System.Windows.Forms.TextBox()
		Me.Data_report = New System.Windows.Forms.TextBox()
		Me.DCBItem = New System.Windows.Forms.ComboBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'TotalePagamento
		'
		Me.TotalePagamento.AcceptsReturn = True
		Me.TotalePagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TotalePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotalePagamento.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotalePagamento.Location = New System.Drawing.Point(1072, 114)
		Me.TotalePagamento.MaxLength = 0
		Me.TotalePagamento.Name = "TotalePagamento"
		Me.TotalePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotalePagamento.Size = New System.Drawing.Size(137, 20)
		Me.TotalePagamento.TabIndex = 17
		Me.TotalePagamento.TabStop = False
		Me.TotalePagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(1093, 9)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(104, 57)
		Me.Command7.TabIndex = 11
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(983, 9)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(104, 57)
		Me.Command1.TabIndex = 9
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGrid1.Location = New System.Drawing.Point(5, 140)
		Me.DataGrid1.Name = "DataGrid1"
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowTemplate.Height = 24
		Me.DataGrid1.Size = New System.Drawing.Size(1207, 410)
		Me.DataGrid1.TabIndex = 96
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(8, 114)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(394, 17)
		Me.Label7.TabIndex = 14
		Me.Label7.Text = "F10 to amend the pay slip"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Ref_Nr)
		Me.Frame1.Controls.Add(Me.Iddata)
		Me.Frame1.Controls.Add(Me.Data_report)
		Me.Frame1.Controls.Add(Me.DCBItem)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Command7)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 32)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(1209, 75)
		Me.Frame1.TabIndex = 4
		Me.Frame1.TabStop = False
		'
		'Ref_Nr
		'
		Me.Ref_Nr.AcceptsReturn = True
		Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
		Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Ref_Nr.Location = New System.Drawing.Point(792, 34)
		Me.Ref_Nr.MaxLength = 0
		Me.Ref_Nr.Name = "Ref_Nr"
		Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ref_Nr.Size = New System.Drawing.Size(185, 20)
		Me.Ref_Nr.TabIndex = 3
		'
		'Iddata
		'
		Me.Iddata.AcceptsReturn = True
		Me.Iddata.BackColor = System.Drawing.SystemColors.Window
		Me.Iddata.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iddata.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iddata.Location = New System.Drawing.Point(120, 15)
		Me.Iddata.MaxLength = 0
		Me.Iddata.Name = "Iddata"
		Me.Iddata.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iddata.Size = New System.Drawing.Size(97, 20)
		Me.Iddata.TabIndex = 0
		'
		'Data_report
		'
		Me.Data_report.AcceptsReturn = True
		Me.Data_report.BackColor = System.Drawing.SystemColors.Window
		Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data_report.Location = New System.Drawing.Point(120, 34)
		Me.Data_report.MaxLength = 0
		Me.Data_report.Name = "Data_report"
		Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data_report.Size = New System.Drawing.Size(97, 20)
		Me.Data_report.TabIndex = 1
		'
		'DCBItem
		'
		Me.DCBItem.Location = New System.Drawing.Point(384, 34)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(345, 21)
		Me.DCBItem.TabIndex = 2
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(736, 37)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(50, 15)
		Me.Label6.TabIndex = 16
		Me.Label6.Text = "Ref nr"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(8, 37)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(97, 15)
		Me.Label4.TabIndex = 14
		Me.Label4.Text = "Report Date"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(240, 36)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(137, 17)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "Bank to charge"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(97, 15)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "Payment Date"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(959, 117)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(113, 15)
		Me.Label5.TabIndex = 18
		Me.Label5.Text = "Total Payment"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-33, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1282, 29)
		Me.Label21.TabIndex = 10
		Me.Label21.Text = "Enter payslip payments "
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'BusteRegistrazionePagamenti
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1217, 556)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.TotalePagamento)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "BusteRegistrazionePagamenti"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
#End Region 
End Class
