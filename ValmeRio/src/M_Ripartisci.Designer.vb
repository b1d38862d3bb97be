Partial Class M_Ripartisci
    Inherits System.Windows.Forms.Form

    Public WithEvents Data As TextBox
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DcBItem As ComboBox
    Public WithEvents DcProgetto As ComboBox
    Public WithEvents Label14 As Label
    Public WithEvents Label30 As Label
    Public WithEvents Label31 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label28 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label13 As Label
    Public WithEvents frame5 As GroupBox
    Public WithEvents ValutaOrigine As TextBox
    Public WithEvents Riga As TextBox
    Public WithEvents Nrmov As TextBox
    Public WithEvents Label23 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Frame1 As GroupBox
    Public WithEvents Text1 As TextBox
    Public WithEvents PropOrigine As TextBox
    Public WithEvents TotaleOriginale As TextBox
    Public WithEvents Command13 As Button
    Public WithEvents Command2 As Button
    Public WithEvents Dare As TextBox
    Public WithEvents Command1 As Button
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents Label11 As Label
    Public WithEvents Label27 As Label
    Public WithEvents Label26 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Frame3 As GroupBox
    Public WithEvents Ref_Nr As TextBox
    Public WithEvents DataOrigine As TextBox
    Public WithEvents DatareportOrigine As TextBox
    Public WithEvents Label6 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Frame2 As GroupBox
    Public WithEvents DataGrid1 As DataGridView
    Public WithEvents Label21 As Label
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextOrigine = New System.Windows.Forms.TextBox()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.DescrMovimento = New System.Windows.Forms.TextBox()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frame5 = New System.Windows.Forms.GroupBox()
        Me.Perc = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Importo = New System.Windows.Forms.TextBox()
        Me.S_budget = New System.Windows.Forms.TextBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Saldo1 = New System.Windows.Forms.TextBox()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.Data_report = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.DcBItem = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.ValutaOrigine = New System.Windows.Forms.TextBox()
        Me.PropOrigine = New System.Windows.Forms.TextBox()
        Me.TotaleOriginale = New System.Windows.Forms.TextBox()
        Me.Riga = New System.Windows.Forms.TextBox()
        Me.Nrmov = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Dare = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DatareportOrigine = New System.Windows.Forms.TextBox()
        Me.DataOrigine = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.frame5.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'frame5
        '
        Me.frame5.BackColor = System.Drawing.SystemColors.Control
        Me.frame5.Controls.Add(Me.Perc)
        Me.frame5.Controls.Add(Me.Label11)
        Me.frame5.Controls.Add(Me.Option10)
        Me.frame5.Controls.Add(Me.Option11)
        Me.frame5.Controls.Add(Me.Option12)
        Me.frame5.Controls.Add(Me.Importo)
        Me.frame5.Controls.Add(Me.S_budget)
        Me.frame5.Controls.Add(Me.Text1)
        Me.frame5.Controls.Add(Me.Saldo1)
        Me.frame5.Controls.Add(Me.Data)
        Me.frame5.Controls.Add(Me.Data_report)
        Me.frame5.Controls.Add(Me.DataCombo2)
        Me.frame5.Controls.Add(Me.ComboSedeAmm)
        Me.frame5.Controls.Add(Me.ComboSede)
        Me.frame5.Controls.Add(Me.DcProgetto)
        Me.frame5.Controls.Add(Me.DcBItem)
        Me.frame5.Controls.Add(Me.Label31)
        Me.frame5.Controls.Add(Me.Label28)
        Me.frame5.Controls.Add(Me.Label24)
        Me.frame5.Controls.Add(Me.Label9)
        Me.frame5.Controls.Add(Me.Label16)
        Me.frame5.Controls.Add(Me.Label15)
        Me.frame5.Controls.Add(Me.Label1)
        Me.frame5.Controls.Add(Me.Label2)
        Me.frame5.Controls.Add(Me.Label22)
        Me.frame5.Controls.Add(Me.Label10)
        Me.frame5.Controls.Add(Me.Label13)
        Me.frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.frame5.Location = New System.Drawing.Point(3, 165)
        Me.frame5.Margin = New System.Windows.Forms.Padding(4)
        Me.frame5.Name = "frame5"
        Me.frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame5.Size = New System.Drawing.Size(1174, 106)
        Me.frame5.TabIndex = 12
        Me.frame5.TabStop = False
        Me.frame5.Text = "Amount for the project"
        '
        'Perc
        '
        Me.Perc.AcceptsReturn = True
        Me.Perc.BackColor = System.Drawing.SystemColors.Window
        Me.Perc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Perc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Perc.Location = New System.Drawing.Point(850, 80)
        Me.Perc.Margin = New System.Windows.Forms.Padding(4)
        Me.Perc.MaxLength = 0
        Me.Perc.Name = "Perc"
        Me.Perc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Perc.Size = New System.Drawing.Size(99, 20)
        Me.Perc.TabIndex = 8
        Me.Perc.TabStop = False
        Me.Perc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(819, 80)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(30, 20)
        Me.Label11.TabIndex = 74
        Me.Label11.Text = "Perc"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(176, 40)
        Me.Option10.Margin = New System.Windows.Forms.Padding(4)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(15, 15)
        Me.Option10.TabIndex = 70
        Me.Option10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option10.UseVisualStyleBackColor = False
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Checked = True
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(347, 40)
        Me.Option11.Margin = New System.Windows.Forms.Padding(4)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(15, 15)
        Me.Option11.TabIndex = 69
        Me.Option11.TabStop = True
        Me.Option11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(447, 40)
        Me.Option12.Margin = New System.Windows.Forms.Padding(4)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(15, 15)
        Me.Option12.TabIndex = 68
        Me.Option12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option12.UseVisualStyleBackColor = False
        '
        'Importo
        '
        Me.Importo.AcceptsReturn = True
        Me.Importo.BackColor = System.Drawing.SystemColors.Window
        Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importo.Location = New System.Drawing.Point(1017, 80)
        Me.Importo.Margin = New System.Windows.Forms.Padding(4)
        Me.Importo.MaxLength = 0
        Me.Importo.Name = "Importo"
        Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importo.Size = New System.Drawing.Size(128, 20)
        Me.Importo.TabIndex = 9
        Me.Importo.TabStop = False
        Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'S_budget
        '
        Me.S_budget.AcceptsReturn = True
        Me.S_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.S_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_budget.Location = New System.Drawing.Point(1037, 58)
        Me.S_budget.Margin = New System.Windows.Forms.Padding(4)
        Me.S_budget.MaxLength = 0
        Me.S_budget.Name = "S_budget"
        Me.S_budget.ReadOnly = True
        Me.S_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_budget.Size = New System.Drawing.Size(108, 20)
        Me.S_budget.TabIndex = 59
        Me.S_budget.TabStop = False
        Me.S_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(427, 80)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 60
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(387, 20)
        Me.Text1.TabIndex = 7
        Me.Text1.TabStop = False
        '
        'Saldo1
        '
        Me.Saldo1.AcceptsReturn = True
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(1037, 22)
        Me.Saldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Saldo1.MaxLength = 0
        Me.Saldo1.Name = "Saldo1"
        Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo1.Size = New System.Drawing.Size(108, 20)
        Me.Saldo1.TabIndex = 38
        Me.Saldo1.TabStop = False
        Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Data
        '
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.Color.White
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data.Location = New System.Drawing.Point(117, 79)
        Me.Data.Margin = New System.Windows.Forms.Padding(4)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(96, 20)
        Me.Data.TabIndex = 5
        Me.Data.TabStop = False
        '
        'Data_report
        '
        Me.Data_report.AcceptsReturn = True
        Me.Data_report.BackColor = System.Drawing.SystemColors.Window
        Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data_report.Location = New System.Drawing.Point(320, 79)
        Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
        Me.Data_report.MaxLength = 0
        Me.Data_report.Name = "Data_report"
        Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_report.Size = New System.Drawing.Size(96, 20)
        Me.Data_report.TabIndex = 6
        Me.Data_report.TabStop = False
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(517, 55)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(297, 21)
        Me.DataCombo2.TabIndex = 4
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(783, 19)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(129, 21)
        Me.ComboSedeAmm.TabIndex = 2
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(556, 19)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(128, 21)
        Me.ComboSede.TabIndex = 1
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(87, 19)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(336, 21)
        Me.DcProgetto.TabIndex = 0
        '
        'DcBItem
        '
        Me.DcBItem.FormattingEnabled = True
        Me.DcBItem.Location = New System.Drawing.Point(117, 55)
        Me.DcBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBItem.Name = "DcBItem"
        Me.DcBItem.Size = New System.Drawing.Size(345, 21)
        Me.DcBItem.TabIndex = 3
        '
        'Label33
        '
        '
        'Label32
        '
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(74, 40)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(97, 15)
        Me.Label31.TabIndex = 71
        Me.Label31.Text = "Digits - B.Items"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(462, 58)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(55, 15)
        Me.Label28.TabIndex = 57
        Me.Label28.Text = "BADGE"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(692, 22)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(97, 15)
        Me.Label24.TabIndex = 44
        Me.Label24.Text = "Field"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(1037, 42)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(108, 15)
        Me.Label9.TabIndex = 40
        Me.Label9.Text = "Budget"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(1037, 7)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(108, 15)
        Me.Label16.TabIndex = 39
        Me.Label16.Text = "Balance"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(11, 22)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(76, 15)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Project"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 82)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(76, 15)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(224, 79)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(97, 20)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Report Date"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(431, 22)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(128, 15)
        Me.Label22.TabIndex = 28
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(11, 58)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(108, 15)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Budget Item"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(944, 80)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(65, 20)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Amount"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ValutaOrigine)
        Me.Frame1.Controls.Add(Me.PropOrigine)
        Me.Frame1.Controls.Add(Me.TotaleOriginale)
        Me.Frame1.Controls.Add(Me.Riga)
        Me.Frame1.Controls.Add(Me.Nrmov)
        Me.Frame1.Controls.Add(Me.Label30)
        Me.Frame1.Controls.Add(Me.Label17)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label23)
        Me.Frame1.Controls.Add(Me.Label27)
        Me.Frame1.Controls.Add(Me.Label26)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(3, 39)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1174, 76)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'ProgettoOr
        '
        '
        'Label34
        '
        '
        'PropStorno
        '
        '
        'SedeCompetenzaOrigine
        '
        '
        'ProgettoOrigineComp
        '
        '
        'sedeAmmOriginale
        '
        '
        'ValutaOrigine
        '
        Me.ValutaOrigine.AcceptsReturn = True
        Me.ValutaOrigine.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ValutaOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ValutaOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ValutaOrigine.Location = New System.Drawing.Point(949, 47)
        Me.ValutaOrigine.Margin = New System.Windows.Forms.Padding(4)
        Me.ValutaOrigine.MaxLength = 0
        Me.ValutaOrigine.Name = "ValutaOrigine"
        Me.ValutaOrigine.ReadOnly = True
        Me.ValutaOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ValutaOrigine.Size = New System.Drawing.Size(44, 20)
        Me.ValutaOrigine.TabIndex = 49
        Me.ValutaOrigine.TabStop = False
        '
        'PropOrigine
        '
        Me.PropOrigine.AcceptsReturn = True
        Me.PropOrigine.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PropOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PropOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PropOrigine.Location = New System.Drawing.Point(667, 12)
        Me.PropOrigine.Margin = New System.Windows.Forms.Padding(4)
        Me.PropOrigine.MaxLength = 0
        Me.PropOrigine.Name = "PropOrigine"
        Me.PropOrigine.ReadOnly = True
        Me.PropOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PropOrigine.Size = New System.Drawing.Size(75, 20)
        Me.PropOrigine.TabIndex = 47
        Me.PropOrigine.TabStop = False
        Me.PropOrigine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleOriginale
        '
        Me.TotaleOriginale.AcceptsReturn = True
        Me.TotaleOriginale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleOriginale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleOriginale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleOriginale.Location = New System.Drawing.Point(391, 12)
        Me.TotaleOriginale.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleOriginale.MaxLength = 0
        Me.TotaleOriginale.Name = "TotaleOriginale"
        Me.TotaleOriginale.ReadOnly = True
        Me.TotaleOriginale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleOriginale.Size = New System.Drawing.Size(107, 20)
        Me.TotaleOriginale.TabIndex = 45
        Me.TotaleOriginale.TabStop = False
        Me.TotaleOriginale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Riga
        '
        Me.Riga.AcceptsReturn = True
        Me.Riga.BackColor = System.Drawing.Color.Red
        Me.Riga.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Riga.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Riga.Location = New System.Drawing.Point(1131, 20)
        Me.Riga.Margin = New System.Windows.Forms.Padding(4)
        Me.Riga.MaxLength = 0
        Me.Riga.Name = "Riga"
        Me.Riga.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Riga.Size = New System.Drawing.Size(75, 20)
        Me.Riga.TabIndex = 25
        Me.Riga.TabStop = False
        Me.Riga.Visible = False
        '
        'Nrmov
        '
        Me.Nrmov.AcceptsReturn = True
        Me.Nrmov.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nrmov.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nrmov.Location = New System.Drawing.Point(149, 12)
        Me.Nrmov.Margin = New System.Windows.Forms.Padding(4)
        Me.Nrmov.MaxLength = 0
        Me.Nrmov.Name = "Nrmov"
        Me.Nrmov.ReadOnly = True
        Me.Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nrmov.Size = New System.Drawing.Size(107, 20)
        Me.Nrmov.TabIndex = 14
        Me.Nrmov.TabStop = False
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(742, 15)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(161, 15)
        Me.Label30.TabIndex = 65
        Me.Label30.Text = "Proportion reversed"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(11, 32)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(143, 15)
        Me.Label17.TabIndex = 56
        Me.Label17.Text = "Project competence"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(525, 32)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(151, 15)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "Branch"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label25
        '
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(949, 32)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(44, 15)
        Me.Label23.TabIndex = 50
        Me.Label23.Text = "Currency"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(506, 15)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(161, 15)
        Me.Label27.TabIndex = 48
        Me.Label27.Text = "Proportion allocated"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(264, 15)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(119, 15)
        Me.Label26.TabIndex = 46
        Me.Label26.Text = "Total amount"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 15)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(129, 15)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Record Nr"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Command3)
        Me.Frame3.Controls.Add(Me.Command2)
        Me.Frame3.Controls.Add(Me.Dare)
        Me.Frame3.Controls.Add(Me.Command1)
        Me.Frame3.Controls.Add(Me.ProgressBar1)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(3, 324)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(1174, 80)
        Me.Frame3.TabIndex = 16
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Total"
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Location = New System.Drawing.Point(892, 13)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.Text = "Delete Row"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(86, 55)
        Me.Command3.TabIndex = 0
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        Me.Command3.Visible = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(984, 13)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.Text = "Insert"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(86, 55)
        Me.Command2.TabIndex = 42
        Me.Command2.TabStop = False
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'saldoeuro
        '
        '
        'avere
        '
        '
        'Dare
        '
        Me.Dare.AcceptsReturn = True
        Me.Dare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Dare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Dare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dare.Location = New System.Drawing.Point(66, 30)
        Me.Dare.Margin = New System.Windows.Forms.Padding(4)
        Me.Dare.MaxLength = 0
        Me.Dare.Name = "Dare"
        Me.Dare.ReadOnly = True
        Me.Dare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dare.Size = New System.Drawing.Size(96, 20)
        Me.Dare.TabIndex = 18
        Me.Dare.TabStop = False
        Me.Dare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(1077, 13)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "Exit"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(86, 55)
        Me.Command1.TabIndex = 17
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 59)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(591, 14)
        Me.ProgressBar1.TabIndex = 41
        Me.ProgressBar1.Visible = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(322, 30)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(53, 21)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Balance"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(162, 30)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(53, 21)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Credit"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(13, 30)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(53, 21)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Debit"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.DataGrid1.ColumnHeadersHeight = 36
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(11, 446)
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
        Me.DataGrid1.Size = New System.Drawing.Size(1155, 245)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 2
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-131, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1569, 31)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Diversion - Amend"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(181, 21)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(97, 15)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Report Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(9, 21)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(76, 15)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Date"
        '
        'DatareportOrigine
        '
        Me.DatareportOrigine.AcceptsReturn = True
        Me.DatareportOrigine.BackColor = System.Drawing.SystemColors.Window
        Me.DatareportOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DatareportOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DatareportOrigine.Location = New System.Drawing.Point(277, 20)
        Me.DatareportOrigine.Margin = New System.Windows.Forms.Padding(4)
        Me.DatareportOrigine.MaxLength = 0
        Me.DatareportOrigine.Name = "DatareportOrigine"
        Me.DatareportOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatareportOrigine.Size = New System.Drawing.Size(85, 20)
        Me.DatareportOrigine.TabIndex = 1
        Me.DatareportOrigine.TabStop = False
        '
        'DataOrigine
        '
        Me.DataOrigine.AcceptsReturn = True
        Me.DataOrigine.BackColor = System.Drawing.SystemColors.Window
        Me.DataOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataOrigine.Location = New System.Drawing.Point(86, 20)
        Me.DataOrigine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataOrigine.MaxLength = 0
        Me.DataOrigine.Name = "DataOrigine"
        Me.DataOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataOrigine.Size = New System.Drawing.Size(85, 20)
        Me.DataOrigine.TabIndex = 0
        Me.DataOrigine.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.DataOrigine)
        Me.Frame2.Controls.Add(Me.DatareportOrigine)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame2.Location = New System.Drawing.Point(3, 115)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1174, 50)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Amount to transfer"
        '
        'TabControl1
        '
        '
        'TabPage1
        '
        Me.Controls.Add(Me.DataGrid1)
        '
        'TabPage2
        '
        '
        'DataGrid2
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'TextOrigine
        '
        Me.TextOrigine.Location = New System.Drawing.Point(11, 47)
        Me.TextOrigine.Name = "TextOrigine"
        Me.TextOrigine.Size = New System.Drawing.Size(257, 20)
        Me.Frame1.Controls.Add(Me.TextOrigine)
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(8, 410)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.Text2)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(134, 410)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(143, 20)
        Me.Label14.Text = "View: Digit B.Items"
        Me.Controls.Add(Me.Label14)
        '
        'Command13
        '
        Me.Command13.Location = New System.Drawing.Point(283, 410)
        Me.Command13.Name = "Command13"
        Me.Command13.Size = New System.Drawing.Size(150, 30)
        Me.Command13.Text = "Summary"
        Me.Controls.Add(Me.Command13)
        '
        'Ref_Nr
        '
        Me.Ref_Nr.Location = New System.Drawing.Point(439, 410)
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.Ref_Nr)
        '
        'DescrMovimento
        '
        Me.DescrMovimento.Location = New System.Drawing.Point(565, 410)
        Me.DescrMovimento.Name = "DescrMovimento"
        Me.DescrMovimento.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.DescrMovimento)
        '
        'M_Ripartisci
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1182, 699)
        Me.Controls.Add(Me.frame5)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "M_Ripartisci"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.frame5.ResumeLayout(False)
        Me.frame5.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
