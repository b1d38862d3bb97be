<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ChiusuraPatrimonialiArrotondamento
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
	Public WithEvents DGACommand9 As System.Windows.Forms.Button
	Public WithEvents DGACommand4 As System.Windows.Forms.Button
    Public WithEvents DGACommand3 As System.Windows.Forms.Button
	Public WithEvents DGACommand8 As System.Windows.Forms.Button
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataReg As System.Windows.Forms.TextBox
    Public WithEvents DGADescrizione As System.Windows.Forms.TextBox
    Public WithEvents DGAsaldoProgetti As System.Windows.Forms.TextBox
	Public WithEvents DGANr_Record As System.Windows.Forms.TextBox
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents righe As System.Data.DataTable = New System.Data.DataTable()
	Public WithEvents DcSedi As System.Windows.Forms.ComboBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DGADataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraPatrimonialiArrotondamento))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DGACommand9 = New System.Windows.Forms.Button()
        Me.DGACommand4 = New System.Windows.Forms.Button()
        Me.DGACommand3 = New System.Windows.Forms.Button()
        Me.DGACommand8 = New System.Windows.Forms.Button()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.DataReg = New System.Windows.Forms.TextBox()
        Me.DGADescrizione = New System.Windows.Forms.TextBox()
        Me.DGAsaldoProgetti = New System.Windows.Forms.TextBox()
        Me.DGANr_Record = New System.Windows.Forms.TextBox()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.righe = New System.Data.DataTable()
        Me.DcSedi = New System.Windows.Forms.ComboBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DGADataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.DGADCBItem = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.DGACheck4 = New System.Windows.Forms.CheckBox()
        CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGADataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGACommand9
        '
        Me.DGACommand9.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand9.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand9.Image = CType(resources.GetObject("DGACommand9.Image"), System.Drawing.Image)
        Me.DGACommand9.Location = New System.Drawing.Point(840, 48)
        Me.DGACommand9.Name = "DGACommand9"
        Me.DGACommand9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand9.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand9.TabIndex = 23
        Me.DGACommand9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand9.UseVisualStyleBackColor = False
        '
        'DGACommand4
        '
        Me.DGACommand4.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand4.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand4.Image = CType(resources.GetObject("DGACommand4.Image"), System.Drawing.Image)
        Me.DGACommand4.Location = New System.Drawing.Point(1131, 48)
        Me.DGACommand4.Name = "DGACommand4"
        Me.DGACommand4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand4.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand4.TabIndex = 22
        Me.DGACommand4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand4.UseVisualStyleBackColor = False
        '
        'DGACommand3
        '
        Me.DGACommand3.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand3.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand3.Image = CType(resources.GetObject("DGACommand3.Image"), System.Drawing.Image)
        Me.DGACommand3.Location = New System.Drawing.Point(937, 48)
        Me.DGACommand3.Name = "DGACommand3"
        Me.DGACommand3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand3.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand3.TabIndex = 21
        Me.DGACommand3.TabStop = False
        Me.DGACommand3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand3.UseVisualStyleBackColor = False
        '
        'DGACommand8
        '
        Me.DGACommand8.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand8.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand8.Image = CType(resources.GetObject("DGACommand8.Image"), System.Drawing.Image)
        Me.DGACommand8.Location = New System.Drawing.Point(1034, 48)
        Me.DGACommand8.Name = "DGACommand8"
        Me.DGACommand8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand8.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand8.TabIndex = 20
        Me.DGACommand8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand8.UseVisualStyleBackColor = False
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
        Me.ComboLingua.TabIndex = 18
        Me.ComboLingua.Text = "IT"
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.SystemColors.Window
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(97, 31)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(75, 20)
        Me.DataFine.TabIndex = 7
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataReg
        '
        Me.DataReg.AcceptsReturn = True
        Me.DataReg.BackColor = System.Drawing.SystemColors.Window
        Me.DataReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReg.Location = New System.Drawing.Point(311, 31)
        Me.DataReg.MaxLength = 0
        Me.DataReg.Name = "DataReg"
        Me.DataReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReg.Size = New System.Drawing.Size(75, 20)
        Me.DataReg.TabIndex = 6
        Me.DataReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DGADescrizione
        '
        Me.DGADescrizione.AcceptsReturn = True
        Me.DGADescrizione.BackColor = System.Drawing.Color.White
        Me.DGADescrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DGADescrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DGADescrizione.Location = New System.Drawing.Point(97, 78)
        Me.DGADescrizione.MaxLength = 60
        Me.DGADescrizione.Name = "DGADescrizione"
        Me.DGADescrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGADescrizione.Size = New System.Drawing.Size(323, 20)
        Me.DGADescrizione.TabIndex = 5
        Me.DGADescrizione.TabStop = False
        Me.DGADescrizione.Text = "Rounding"
        '
        'DGAsaldoProgetti
        '
        Me.DGAsaldoProgetti.AcceptsReturn = True
        Me.DGAsaldoProgetti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGAsaldoProgetti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DGAsaldoProgetti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DGAsaldoProgetti.Location = New System.Drawing.Point(534, 78)
        Me.DGAsaldoProgetti.MaxLength = 0
        Me.DGAsaldoProgetti.Name = "DGAsaldoProgetti"
        Me.DGAsaldoProgetti.ReadOnly = True
        Me.DGAsaldoProgetti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGAsaldoProgetti.Size = New System.Drawing.Size(97, 20)
        Me.DGAsaldoProgetti.TabIndex = 2
        Me.DGAsaldoProgetti.TabStop = False
        Me.DGAsaldoProgetti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DGANr_Record
        '
        Me.DGANr_Record.AcceptsReturn = True
        Me.DGANr_Record.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGANr_Record.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DGANr_Record.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DGANr_Record.Location = New System.Drawing.Point(761, 78)
        Me.DGANr_Record.MaxLength = 0
        Me.DGANr_Record.Name = "DGANr_Record"
        Me.DGANr_Record.ReadOnly = True
        Me.DGANr_Record.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGANr_Record.Size = New System.Drawing.Size(73, 20)
        Me.DGANr_Record.TabIndex = 1
        Me.DGANr_Record.TabStop = False
        '
        'DcSedi
        '
        Me.DcSedi.FormattingEnabled = True
        Me.DcSedi.Location = New System.Drawing.Point(97, 54)
        Me.DcSedi.Name = "DcSedi"
        Me.DcSedi.Size = New System.Drawing.Size(219, 21)
        Me.DcSedi.TabIndex = 8
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 104)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1214, 9)
        Me.ProgressBar1.TabIndex = 19
        '
        'DGADataGrid1
        '
        Me.DGADataGrid1.AllowUserToAddRows = False
        Me.DGADataGrid1.AllowUserToDeleteRows = False
        Me.DGADataGrid1.AllowUserToOrderColumns = True
        Me.DGADataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGADataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGADataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGADataGrid1.Location = New System.Drawing.Point(6, 120)
        Me.DGADataGrid1.Name = "DGADataGrid1"
        Me.DGADataGrid1.ReadOnly = True
        Me.DGADataGrid1.RowHeadersWidth = 20
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGADataGrid1.RowTemplate.Height = 18
        Me.DGADataGrid1.RowTemplate.ReadOnly = True
        Me.DGADataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGADataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGADataGrid1.ShowCellErrors = False
        Me.DGADataGrid1.ShowEditingIcon = False
        Me.DGADataGrid1.ShowRowErrors = False
        Me.DGADataGrid1.Size = New System.Drawing.Size(1222, 593)
        Me.DGADataGrid1.StandardTab = True
        Me.DGADataGrid1.TabIndex = 17
        Me.DGADataGrid1.TabStop = False
        Me.DGADataGrid1.VirtualMode = True
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(8, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(337, 17)
        Me.Label8.TabIndex = 26
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(10, 57)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(66, 15)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Branch"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(637, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(106, 15)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Last Rcd. Number"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(12, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(41, 15)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(178, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(137, 15)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Record Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(10, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(89, 15)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Description"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(431, 81)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Total"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-37, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1305, 26)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Closing Roundings"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DGADCBItem
        '
        Me.DGADCBItem.FormattingEnabled = True
        Me.DGADCBItem.Location = New System.Drawing.Point(417, 54)
        Me.DGADCBItem.Name = "DGADCBItem"
        Me.DGADCBItem.Size = New System.Drawing.Size(417, 21)
        Me.DGADCBItem.TabIndex = 27
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(324, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(87, 15)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Account"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(431, 34)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(125, 15)
        Me.Label27.TabIndex = 61
        Me.Label27.Text = "Exchange differences"
        '
        'DGACheck4
        '
        Me.DGACheck4.BackColor = System.Drawing.SystemColors.Control
        Me.DGACheck4.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACheck4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACheck4.Location = New System.Drawing.Point(570, 34)
        Me.DGACheck4.Name = "DGACheck4"
        Me.DGACheck4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACheck4.Size = New System.Drawing.Size(14, 15)
        Me.DGACheck4.TabIndex = 60
        Me.DGACheck4.UseVisualStyleBackColor = False
        '
        'ChiusuraPatrimonialiArrotondamento
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1231, 721)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.DGACheck4)
        Me.Controls.Add(Me.DGADCBItem)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DGACommand9)
        Me.Controls.Add(Me.DGACommand4)
        Me.Controls.Add(Me.DGACommand3)
        Me.Controls.Add(Me.DGACommand8)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataReg)
        Me.Controls.Add(Me.DGADescrizione)
        Me.Controls.Add(Me.DGAsaldoProgetti)
        Me.Controls.Add(Me.DGANr_Record)
        Me.Controls.Add(Me.DcSedi)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DGADataGrid1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "ChiusuraPatrimonialiArrotondamento"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGADataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents DGADCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents DGACheck4 As System.Windows.Forms.CheckBox
#End Region
End Class
