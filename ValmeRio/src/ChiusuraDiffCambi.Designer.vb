<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChiusuraDiffCambi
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
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DataReg As System.Windows.Forms.TextBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents saldoProgetti As System.Windows.Forms.TextBox
    Public WithEvents Nr_Record As System.Windows.Forms.TextBox
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents righe As System.Data.DataTable = New System.Data.DataTable()
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraDiffCambi))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Command24 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.DataReg = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.saldoProgetti = New System.Windows.Forms.TextBox()
        Me.Nr_Record = New System.Windows.Forms.TextBox()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.righe = New System.Data.DataTable()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(910, 31)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(97, 49)
        Me.Command3.TabIndex = 20
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Command3, "G/C riunendo i campi da riunire")
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(550, 56)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(17, 17)
        Me.Check1.TabIndex = 27
        Me.Check1.UseVisualStyleBackColor = False
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Check3.Checked = True
        Me.Check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check3.Location = New System.Drawing.Point(696, 56)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(17, 17)
        Me.Check3.TabIndex = 25
        Me.Check3.UseVisualStyleBackColor = False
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
        Me.ComboLingua.TabIndex = 24
        Me.ComboLingua.Text = "IT"
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.Location = New System.Drawing.Point(1013, 78)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(97, 49)
        Me.Command24.TabIndex = 22
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command24.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1013, 31)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(97, 49)
        Me.Command8.TabIndex = 21
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1116, 78)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(97, 49)
        Me.Command4.TabIndex = 19
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.Location = New System.Drawing.Point(910, 78)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(97, 49)
        Me.Command9.TabIndex = 18
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command9.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 121)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(892, 9)
        Me.ProgressBar1.TabIndex = 23
        '
        'Data
        '
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.SystemColors.Window
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data.Location = New System.Drawing.Point(86, 31)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(84, 20)
        Me.Data.TabIndex = 5
        Me.Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataReg
        '
        Me.DataReg.AcceptsReturn = True
        Me.DataReg.BackColor = System.Drawing.SystemColors.Window
        Me.DataReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReg.Location = New System.Drawing.Point(315, 32)
        Me.DataReg.MaxLength = 0
        Me.DataReg.Name = "DataReg"
        Me.DataReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReg.Size = New System.Drawing.Size(84, 20)
        Me.DataReg.TabIndex = 4
        Me.DataReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.Color.White
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(87, 78)
        Me.Descrizione.MaxLength = 60
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(260, 20)
        Me.Descrizione.TabIndex = 3
        Me.Descrizione.TabStop = False
        Me.Descrizione.Text = "Exchange difference"
        '
        'saldoProgetti
        '
        Me.saldoProgetti.AcceptsReturn = True
        Me.saldoProgetti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldoProgetti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldoProgetti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldoProgetti.Location = New System.Drawing.Point(481, 78)
        Me.saldoProgetti.MaxLength = 0
        Me.saldoProgetti.Name = "saldoProgetti"
        Me.saldoProgetti.ReadOnly = True
        Me.saldoProgetti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldoProgetti.Size = New System.Drawing.Size(97, 20)
        Me.saldoProgetti.TabIndex = 2
        Me.saldoProgetti.TabStop = False
        Me.saldoProgetti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Nr_Record
        '
        Me.Nr_Record.AcceptsReturn = True
        Me.Nr_Record.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nr_Record.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nr_Record.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nr_Record.Location = New System.Drawing.Point(760, 78)
        Me.Nr_Record.MaxLength = 0
        Me.Nr_Record.Name = "Nr_Record"
        Me.Nr_Record.ReadOnly = True
        Me.Nr_Record.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nr_Record.Size = New System.Drawing.Size(73, 20)
        Me.Nr_Record.TabIndex = 1
        Me.Nr_Record.TabStop = False
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(86, 54)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(278, 21)
        Me.DataCombo2.TabIndex = 6
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(478, 31)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(355, 21)
        Me.DcProgettoL.TabIndex = 7
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(3, 133)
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
        Me.DataGrid1.Size = New System.Drawing.Size(1210, 445)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 15
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(389, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(161, 17)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Group By Project"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(567, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(129, 17)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Only Deb/Creditors"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(405, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(67, 19)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Project"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(593, 80)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(137, 17)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Last Rcd. Number"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(0, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(41, 17)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Date"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(174, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(135, 17)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Record Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(92, 21)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Description"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(389, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Dff. Exchange"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(0, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(81, 18)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Deb/Creditor"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-47, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1319, 29)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Enter Exchange Differences"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(12, 101)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(352, 17)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = " "
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ChiusuraDiffCambi
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1225, 590)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Command24)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Command9)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Data)
        Me.Controls.Add(Me.DataReg)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.saldoProgetti)
        Me.Controls.Add(Me.Nr_Record)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "ChiusuraDiffCambi"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        InitializeDataGridView(DataGrid1)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")
#End Region
End Class
