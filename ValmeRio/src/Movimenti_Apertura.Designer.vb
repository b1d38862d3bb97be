Partial Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Movimenti_Apertura))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DcConto = New System.Windows.Forms.ComboBox()
        Me.DcBadge = New System.Windows.Forms.ComboBox()
        Me.DcSedeAmm = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.DcSedeComp = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Europrelievi = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Elenco = New System.Data.DataTable()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.SaldoBilA1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.S_EuroSel1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.s_euro1 = New System.Windows.Forms.TextBox()
        Me.s_locale1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DcContatto = New System.Windows.Forms.ComboBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.SaldoBilA = New System.Windows.Forms.TextBox()
        Me.TBox14 = New System.Windows.Forms.TextBox()
        Me.TBox11 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TBox13 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TBox12 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TBox7 = New System.Windows.Forms.TextBox()
        Me.TBox10 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TBoxCheck = New System.Windows.Forms.TextBox()
        Me.TBox9 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TBox8 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TBox4 = New System.Windows.Forms.TextBox()
        Me.TBox3 = New System.Windows.Forms.TextBox()
        Me.TBox1 = New System.Windows.Forms.TextBox()
        Me.TBox6 = New System.Windows.Forms.TextBox()
        Me.TBox5 = New System.Windows.Forms.TextBox()
        Me.TBox2 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.S_EuroSel = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.s_euro = New System.Windows.Forms.TextBox()
        Me.s_locale = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGridSaldi = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.DataGridR = New System.Windows.Forms.DataGridView()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.S_EuroSelR = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.DcContattoR = New System.Windows.Forms.ComboBox()
        Me.Text1R = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.EuroprelieviR = New System.Windows.Forms.TextBox()
        Me.DCProgettoR = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.DcContoR = New System.Windows.Forms.ComboBox()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridSaldi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(944, 108)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(69, 45)
        Me.Command7.TabIndex = 34
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.Location = New System.Drawing.Point(1034, 215)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(69, 45)
        Me.Command18.TabIndex = 5
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command18.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1020, 108)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(69, 45)
        Me.Command8.TabIndex = 3
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(208, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(57, 15)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "String"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(14, 131)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 15)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Find Amount"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(252, 85)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(86, 15)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Field"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(14, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(57, 15)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Currency"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(14, 35)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(81, 15)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Account"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DcConto
        '
        Me.DcConto.FormattingEnabled = True
        Me.DcConto.Location = New System.Drawing.Point(101, 32)
        Me.DcConto.Name = "DcConto"
        Me.DcConto.Size = New System.Drawing.Size(286, 21)
        Me.DcConto.TabIndex = 32
        '
        'DcBadge
        '
        Me.DcBadge.FormattingEnabled = True
        Me.DcBadge.Location = New System.Drawing.Point(257, 105)
        Me.DcBadge.Name = "DcBadge"
        Me.DcBadge.Size = New System.Drawing.Size(265, 21)
        Me.DcBadge.TabIndex = 28
        '
        'DcSedeAmm
        '
        Me.DcSedeAmm.FormattingEnabled = True
        Me.DcSedeAmm.Location = New System.Drawing.Point(344, 82)
        Me.DcSedeAmm.Name = "DcSedeAmm"
        Me.DcSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.DcSedeAmm.TabIndex = 20
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(101, 105)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(73, 21)
        Me.DCValute.TabIndex = 19
        '
        'DcSedeComp
        '
        Me.DcSedeComp.FormattingEnabled = True
        Me.DcSedeComp.Location = New System.Drawing.Point(101, 82)
        Me.DcSedeComp.Name = "DcSedeComp"
        Me.DcSedeComp.Size = New System.Drawing.Size(145, 21)
        Me.DcSedeComp.TabIndex = 18
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(101, 59)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(286, 21)
        Me.DcProgetto.TabIndex = 13
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.White
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(271, 128)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(286, 20)
        Me.Text1.TabIndex = 9
        Me.Text1.TabStop = False
        '
        'Europrelievi
        '
        Me.Europrelievi.AcceptsReturn = True
        Me.Europrelievi.BackColor = System.Drawing.Color.White
        Me.Europrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Europrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Europrelievi.Location = New System.Drawing.Point(101, 128)
        Me.Europrelievi.MaxLength = 0
        Me.Europrelievi.Name = "Europrelievi"
        Me.Europrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Europrelievi.Size = New System.Drawing.Size(97, 20)
        Me.Europrelievi.TabIndex = 12
        Me.Europrelievi.TabStop = False
        Me.Europrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(14, 62)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(81, 15)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "Project"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(14, 85)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(65, 15)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(176, 108)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(81, 15)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "BADGE"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Elenco
        '
        '
        'CommonDialog1
        '
        '
        'CommonDialog1Save
        '
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-93, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1340, 29)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Opening Records Analysis"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(10, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1103, 185)
        Me.TabControl1.TabIndex = 38
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Label24)
        Me.TabPage1.Controls.Add(Me.SaldoBilA1)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.S_EuroSel1)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.s_euro1)
        Me.TabPage1.Controls.Add(Me.s_locale1)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.DcContatto)
        Me.TabPage1.Controls.Add(Me.Check1)
        Me.TabPage1.Controls.Add(Me.Text1)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Command7)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Command8)
        Me.TabPage1.Controls.Add(Me.Europrelievi)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.DcProgetto)
        Me.TabPage1.Controls.Add(Me.DcSedeComp)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.DCValute)
        Me.TabPage1.Controls.Add(Me.DcSedeAmm)
        Me.TabPage1.Controls.Add(Me.DcBadge)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.DcConto)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1095, 159)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Filters"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(810, 35)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(175, 15)
        Me.Label24.TabIndex = 115
        Me.Label24.Text = "Open Balance in €"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SaldoBilA1
        '
        Me.SaldoBilA1.AcceptsReturn = True
        Me.SaldoBilA1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoBilA1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoBilA1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoBilA1.Location = New System.Drawing.Point(993, 32)
        Me.SaldoBilA1.MaxLength = 0
        Me.SaldoBilA1.Name = "SaldoBilA1"
        Me.SaldoBilA1.ReadOnly = True
        Me.SaldoBilA1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoBilA1.Size = New System.Drawing.Size(96, 20)
        Me.SaldoBilA1.TabIndex = 114
        Me.SaldoBilA1.TabStop = False
        Me.SaldoBilA1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(878, 88)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(103, 15)
        Me.Label17.TabIndex = 57
        Me.Label17.Text = "Selected Euro"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'S_EuroSel1
        '
        Me.S_EuroSel1.AcceptsReturn = True
        Me.S_EuroSel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.S_EuroSel1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_EuroSel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_EuroSel1.Location = New System.Drawing.Point(993, 84)
        Me.S_EuroSel1.MaxLength = 0
        Me.S_EuroSel1.Name = "S_EuroSel1"
        Me.S_EuroSel1.ReadOnly = True
        Me.S_EuroSel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_EuroSel1.Size = New System.Drawing.Size(96, 20)
        Me.S_EuroSel1.TabIndex = 56
        Me.S_EuroSel1.TabStop = False
        Me.S_EuroSel1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(784, 61)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(41, 15)
        Me.Label18.TabIndex = 54
        Me.Label18.Text = "Currency"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(938, 61)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(41, 15)
        Me.Label19.TabIndex = 55
        Me.Label19.Text = "Euro"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        's_euro1
        '
        Me.s_euro1.AcceptsReturn = True
        Me.s_euro1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_euro1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_euro1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_euro1.Location = New System.Drawing.Point(993, 58)
        Me.s_euro1.MaxLength = 0
        Me.s_euro1.Name = "s_euro1"
        Me.s_euro1.ReadOnly = True
        Me.s_euro1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_euro1.Size = New System.Drawing.Size(96, 20)
        Me.s_euro1.TabIndex = 52
        Me.s_euro1.TabStop = False
        Me.s_euro1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_locale1
        '
        Me.s_locale1.AcceptsReturn = True
        Me.s_locale1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_locale1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_locale1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_locale1.Location = New System.Drawing.Point(833, 58)
        Me.s_locale1.MaxLength = 0
        Me.s_locale1.Name = "s_locale1"
        Me.s_locale1.ReadOnly = True
        Me.s_locale1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_locale1.Size = New System.Drawing.Size(97, 20)
        Me.s_locale1.TabIndex = 53
        Me.s_locale1.TabStop = False
        Me.s_locale1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(395, 35)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(123, 15)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Debitor/Creditor"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcContatto
        '
        Me.DcContatto.FormattingEnabled = True
        Me.DcContatto.Location = New System.Drawing.Point(524, 32)
        Me.DcContatto.Name = "DcContatto"
        Me.DcContatto.Size = New System.Drawing.Size(286, 21)
        Me.DcContatto.TabIndex = 38
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.ForeColor = System.Drawing.Color.Navy
        Me.Check1.Location = New System.Drawing.Point(17, 9)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(102, 17)
        Me.Check1.TabIndex = 35
        Me.Check1.Text = "Viewe Balances"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label25)
        Me.TabPage2.Controls.Add(Me.SaldoBilA)
        Me.TabPage2.Controls.Add(Me.TBox14)
        Me.TabPage2.Controls.Add(Me.TBox11)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.TBox13)
        Me.TabPage2.Controls.Add(Me.Label20)
        Me.TabPage2.Controls.Add(Me.TBox12)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.TBox7)
        Me.TabPage2.Controls.Add(Me.TBox10)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.TBoxCheck)
        Me.TabPage2.Controls.Add(Me.TBox9)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.TBox8)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.Label28)
        Me.TabPage2.Controls.Add(Me.TBox4)
        Me.TabPage2.Controls.Add(Me.TBox3)
        Me.TabPage2.Controls.Add(Me.TBox1)
        Me.TabPage2.Controls.Add(Me.TBox6)
        Me.TabPage2.Controls.Add(Me.TBox5)
        Me.TabPage2.Controls.Add(Me.TBox2)
        Me.TabPage2.Controls.Add(Me.Label29)
        Me.TabPage2.Controls.Add(Me.Label30)
        Me.TabPage2.Controls.Add(Me.Label31)
        Me.TabPage2.Controls.Add(Me.Label32)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.S_EuroSel)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.s_euro)
        Me.TabPage2.Controls.Add(Me.s_locale)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1095, 159)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Edit"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(810, 33)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(175, 15)
        Me.Label25.TabIndex = 113
        Me.Label25.Text = "Open Balance in €"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SaldoBilA
        '
        Me.SaldoBilA.AcceptsReturn = True
        Me.SaldoBilA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoBilA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoBilA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoBilA.Location = New System.Drawing.Point(993, 30)
        Me.SaldoBilA.MaxLength = 0
        Me.SaldoBilA.Name = "SaldoBilA"
        Me.SaldoBilA.ReadOnly = True
        Me.SaldoBilA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoBilA.Size = New System.Drawing.Size(96, 20)
        Me.SaldoBilA.TabIndex = 110
        Me.SaldoBilA.TabStop = False
        Me.SaldoBilA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox14
        '
        Me.TBox14.AcceptsReturn = True
        Me.TBox14.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox14.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox14.Location = New System.Drawing.Point(687, 52)
        Me.TBox14.MaxLength = 0
        Me.TBox14.Name = "TBox14"
        Me.TBox14.ReadOnly = True
        Me.TBox14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox14.Size = New System.Drawing.Size(74, 20)
        Me.TBox14.TabIndex = 109
        Me.TBox14.TabStop = False
        Me.TBox14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox11
        '
        Me.TBox11.AcceptsReturn = True
        Me.TBox11.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox11.Location = New System.Drawing.Point(585, 52)
        Me.TBox11.MaxLength = 0
        Me.TBox11.Name = "TBox11"
        Me.TBox11.ReadOnly = True
        Me.TBox11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox11.Size = New System.Drawing.Size(74, 20)
        Me.TBox11.TabIndex = 108
        Me.TBox11.TabStop = False
        Me.TBox11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(388, 55)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(197, 15)
        Me.Label23.TabIndex = 107
        Me.Label23.Text = "Opening Scriptures Selected"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBox13
        '
        Me.TBox13.AcceptsReturn = True
        Me.TBox13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox13.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox13.Location = New System.Drawing.Point(585, 112)
        Me.TBox13.MaxLength = 0
        Me.TBox13.Name = "TBox13"
        Me.TBox13.ReadOnly = True
        Me.TBox13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox13.Size = New System.Drawing.Size(74, 20)
        Me.TBox13.TabIndex = 106
        Me.TBox13.TabStop = False
        Me.TBox13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(388, 115)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(197, 15)
        Me.Label20.TabIndex = 105
        Me.Label20.Text = "Opening Scriptures Existing After"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBox12
        '
        Me.TBox12.AcceptsReturn = True
        Me.TBox12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox12.Location = New System.Drawing.Point(585, 92)
        Me.TBox12.MaxLength = 0
        Me.TBox12.Name = "TBox12"
        Me.TBox12.ReadOnly = True
        Me.TBox12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox12.Size = New System.Drawing.Size(74, 20)
        Me.TBox12.TabIndex = 104
        Me.TBox12.TabStop = False
        Me.TBox12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(388, 95)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(197, 15)
        Me.Label9.TabIndex = 103
        Me.Label9.Text = "Expected Opening Rkd"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(6, 135)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(297, 15)
        Me.Label8.TabIndex = 102
        Me.Label8.Text = "Current opening entries - Balance <> 0"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBox7
        '
        Me.TBox7.AcceptsReturn = True
        Me.TBox7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox7.Location = New System.Drawing.Point(309, 132)
        Me.TBox7.MaxLength = 0
        Me.TBox7.Name = "TBox7"
        Me.TBox7.ReadOnly = True
        Me.TBox7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox7.Size = New System.Drawing.Size(74, 20)
        Me.TBox7.TabIndex = 101
        Me.TBox7.TabStop = False
        Me.TBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox10
        '
        Me.TBox10.AcceptsReturn = True
        Me.TBox10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox10.Location = New System.Drawing.Point(585, 72)
        Me.TBox10.MaxLength = 0
        Me.TBox10.Name = "TBox10"
        Me.TBox10.ReadOnly = True
        Me.TBox10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox10.Size = New System.Drawing.Size(74, 20)
        Me.TBox10.TabIndex = 100
        Me.TBox10.TabStop = False
        Me.TBox10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(388, 75)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(197, 15)
        Me.Label7.TabIndex = 99
        Me.Label7.Text = "Opening Rkd to be removed"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(704, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(41, 15)
        Me.Label6.TabIndex = 98
        Me.Label6.Text = "Check"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TBoxCheck
        '
        Me.TBoxCheck.AcceptsReturn = True
        Me.TBoxCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TBoxCheck.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBoxCheck.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBoxCheck.Location = New System.Drawing.Point(687, 32)
        Me.TBoxCheck.MaxLength = 0
        Me.TBoxCheck.Name = "TBoxCheck"
        Me.TBoxCheck.ReadOnly = True
        Me.TBoxCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBoxCheck.Size = New System.Drawing.Size(74, 20)
        Me.TBoxCheck.TabIndex = 97
        Me.TBoxCheck.TabStop = False
        Me.TBoxCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox9
        '
        Me.TBox9.AcceptsReturn = True
        Me.TBox9.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TBox9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBox9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox9.Location = New System.Drawing.Point(585, 32)
        Me.TBox9.MaxLength = 0
        Me.TBox9.Name = "TBox9"
        Me.TBox9.ReadOnly = True
        Me.TBox9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox9.Size = New System.Drawing.Size(74, 20)
        Me.TBox9.TabIndex = 96
        Me.TBox9.TabStop = False
        Me.TBox9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(388, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(197, 15)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = "Opening Rkd in place"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(717, 104)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(183, 52)
        Me.Button3.TabIndex = 46
        Me.Button3.Text = "Prepare Clean Opening Balance"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'TBox8
        '
        Me.TBox8.AcceptsReturn = True
        Me.TBox8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TBox8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBox8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox8.Location = New System.Drawing.Point(585, 12)
        Me.TBox8.MaxLength = 0
        Me.TBox8.Name = "TBox8"
        Me.TBox8.ReadOnly = True
        Me.TBox8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox8.Size = New System.Drawing.Size(74, 20)
        Me.TBox8.TabIndex = 94
        Me.TBox8.TabStop = False
        Me.TBox8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(388, 15)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(197, 15)
        Me.Label27.TabIndex = 93
        Me.Label27.Text = "Opening Rkd Removed"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(6, 115)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(297, 15)
        Me.Label28.TabIndex = 92
        Me.Label28.Text = "Opening Rkd Balance =0 by Pr./Branch/Currency"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBox4
        '
        Me.TBox4.AcceptsReturn = True
        Me.TBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox4.Location = New System.Drawing.Point(309, 72)
        Me.TBox4.MaxLength = 0
        Me.TBox4.Name = "TBox4"
        Me.TBox4.ReadOnly = True
        Me.TBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox4.Size = New System.Drawing.Size(74, 20)
        Me.TBox4.TabIndex = 91
        Me.TBox4.TabStop = False
        Me.TBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox3
        '
        Me.TBox3.AcceptsReturn = True
        Me.TBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox3.Location = New System.Drawing.Point(309, 52)
        Me.TBox3.MaxLength = 0
        Me.TBox3.Name = "TBox3"
        Me.TBox3.ReadOnly = True
        Me.TBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox3.Size = New System.Drawing.Size(74, 20)
        Me.TBox3.TabIndex = 89
        Me.TBox3.TabStop = False
        Me.TBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox1
        '
        Me.TBox1.AcceptsReturn = True
        Me.TBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox1.Location = New System.Drawing.Point(309, 32)
        Me.TBox1.MaxLength = 0
        Me.TBox1.Name = "TBox1"
        Me.TBox1.ReadOnly = True
        Me.TBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox1.Size = New System.Drawing.Size(74, 20)
        Me.TBox1.TabIndex = 90
        Me.TBox1.TabStop = False
        Me.TBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox6
        '
        Me.TBox6.AcceptsReturn = True
        Me.TBox6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox6.Location = New System.Drawing.Point(309, 112)
        Me.TBox6.MaxLength = 0
        Me.TBox6.Name = "TBox6"
        Me.TBox6.ReadOnly = True
        Me.TBox6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox6.Size = New System.Drawing.Size(74, 20)
        Me.TBox6.TabIndex = 88
        Me.TBox6.TabStop = False
        Me.TBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox5
        '
        Me.TBox5.AcceptsReturn = True
        Me.TBox5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TBox5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox5.Location = New System.Drawing.Point(309, 92)
        Me.TBox5.MaxLength = 0
        Me.TBox5.Name = "TBox5"
        Me.TBox5.ReadOnly = True
        Me.TBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox5.Size = New System.Drawing.Size(74, 20)
        Me.TBox5.TabIndex = 86
        Me.TBox5.TabStop = False
        Me.TBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TBox2
        '
        Me.TBox2.AcceptsReturn = True
        Me.TBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TBox2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBox2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBox2.Location = New System.Drawing.Point(309, 12)
        Me.TBox2.MaxLength = 0
        Me.TBox2.Name = "TBox2"
        Me.TBox2.ReadOnly = True
        Me.TBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TBox2.Size = New System.Drawing.Size(74, 20)
        Me.TBox2.TabIndex = 87
        Me.TBox2.TabStop = False
        Me.TBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(6, 95)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(297, 15)
        Me.Label29.TabIndex = 85
        Me.Label29.Text = "Opening Rkd Balance =0 by Pr."
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(6, 15)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(297, 15)
        Me.Label30.TabIndex = 84
        Me.Label30.Text = "Number of Opening Writings Saved"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(5, 35)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(297, 15)
        Me.Label31.TabIndex = 81
        Me.Label31.Text = "Number of Opening Writings Existing at the beginning"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(6, 55)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(297, 15)
        Me.Label32.TabIndex = 83
        Me.Label32.Text = "Opening entries with Balance =0 and Credit/Debtor =0"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(6, 75)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(297, 15)
        Me.Label33.TabIndex = 82
        Me.Label33.Text = "Opening entries with Balance =0 and Credit/Debtor >0"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(884, 82)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(103, 15)
        Me.Label16.TabIndex = 63
        Me.Label16.Text = "Selected Euro"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'S_EuroSel
        '
        Me.S_EuroSel.AcceptsReturn = True
        Me.S_EuroSel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.S_EuroSel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_EuroSel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_EuroSel.Location = New System.Drawing.Point(993, 79)
        Me.S_EuroSel.MaxLength = 0
        Me.S_EuroSel.Name = "S_EuroSel"
        Me.S_EuroSel.ReadOnly = True
        Me.S_EuroSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_EuroSel.Size = New System.Drawing.Size(96, 20)
        Me.S_EuroSel.TabIndex = 62
        Me.S_EuroSel.TabStop = False
        Me.S_EuroSel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(790, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(41, 15)
        Me.Label5.TabIndex = 60
        Me.Label5.Text = "Currency"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(944, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(41, 15)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = "Euro"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        's_euro
        '
        Me.s_euro.AcceptsReturn = True
        Me.s_euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_euro.Location = New System.Drawing.Point(993, 56)
        Me.s_euro.MaxLength = 0
        Me.s_euro.Name = "s_euro"
        Me.s_euro.ReadOnly = True
        Me.s_euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_euro.Size = New System.Drawing.Size(96, 20)
        Me.s_euro.TabIndex = 58
        Me.s_euro.TabStop = False
        Me.s_euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_locale
        '
        Me.s_locale.AcceptsReturn = True
        Me.s_locale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_locale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_locale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_locale.Location = New System.Drawing.Point(839, 56)
        Me.s_locale.MaxLength = 0
        Me.s_locale.Name = "s_locale"
        Me.s_locale.ReadOnly = True
        Me.s_locale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_locale.Size = New System.Drawing.Size(97, 20)
        Me.s_locale.TabIndex = 59
        Me.s_locale.TabStop = False
        Me.s_locale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(906, 104)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(183, 52)
        Me.Button1.TabIndex = 44
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox4.Location = New System.Drawing.Point(550, 197)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(156, 17)
        Me.CheckBox4.TabIndex = 43
        Me.CheckBox4.Text = "Debtor/Creditor Balance =0"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox3.Location = New System.Drawing.Point(307, 197)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox3.TabIndex = 42
        Me.CheckBox3.Text = "Project =0"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox2.Location = New System.Drawing.Point(755, 197)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(256, 17)
        Me.CheckBox2.TabIndex = 41
        Me.CheckBox2.Text = "Currency, Comp Location and Project Balance=0"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox1.Location = New System.Drawing.Point(435, 197)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(89, 17)
        Me.CheckBox1.TabIndex = 40
        Me.CheckBox1.Text = "Balance <> 0"
        Me.CheckBox1.UseVisualStyleBackColor = True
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
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGrid1.Location = New System.Drawing.Point(8, 277)
        Me.DataGrid1.Name = "DataGrid1"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.Size = New System.Drawing.Size(1122, 325)
        Me.DataGrid1.TabIndex = 96
        '
        'DataGridSaldi
        '
        Me.DataGridSaldi.AllowUserToAddRows = False
        Me.DataGridSaldi.AllowUserToDeleteRows = False
        Me.DataGridSaldi.AllowUserToOrderColumns = True
        Me.DataGridSaldi.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldi.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridSaldi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridSaldi.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridSaldi.Location = New System.Drawing.Point(8, 277)
        Me.DataGridSaldi.Name = "DataGridSaldi"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldi.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridSaldi.RowHeadersVisible = False
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldi.RowTemplate.Height = 18
        Me.DataGridSaldi.Size = New System.Drawing.Size(1122, 325)
        Me.DataGridSaldi.TabIndex = 97
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.CheckBox5)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Controls.Add(Me.CheckBox3)
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Controls.Add(Me.CheckBox4)
        Me.Panel1.Controls.Add(Me.CheckBox2)
        Me.Panel1.Controls.Add(Me.Command18)
        Me.Panel1.Location = New System.Drawing.Point(6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1122, 267)
        Me.Panel1.TabIndex = 98
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox5.Location = New System.Drawing.Point(156, 197)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(91, 17)
        Me.CheckBox5.TabIndex = 44
        Me.CheckBox5.Text = "Curr Available"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'DataGridR
        '
        Me.DataGridR.AllowUserToAddRows = False
        Me.DataGridR.AllowUserToDeleteRows = False
        Me.DataGridR.AllowUserToOrderColumns = True
        Me.DataGridR.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridR.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridR.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridR.Location = New System.Drawing.Point(7, 92)
        Me.DataGridR.Name = "DataGridR"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridR.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridR.RowHeadersVisible = False
        Me.DataGridR.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridR.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridR.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridR.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridR.RowTemplate.Height = 18
        Me.DataGridR.Size = New System.Drawing.Size(1125, 510)
        Me.DataGridR.TabIndex = 99
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(-3, 32)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(1146, 639)
        Me.TabControl2.TabIndex = 100
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Panel1)
        Me.TabPage3.Controls.Add(Me.DataGrid1)
        Me.TabPage3.Controls.Add(Me.DataGridSaldi)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1138, 613)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Delete"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.Label38)
        Me.TabPage4.Controls.Add(Me.S_EuroSelR)
        Me.TabPage4.Controls.Add(Me.Button4)
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Label26)
        Me.TabPage4.Controls.Add(Me.DcContattoR)
        Me.TabPage4.Controls.Add(Me.Text1R)
        Me.TabPage4.Controls.Add(Me.Label34)
        Me.TabPage4.Controls.Add(Me.Label35)
        Me.TabPage4.Controls.Add(Me.Label36)
        Me.TabPage4.Controls.Add(Me.EuroprelieviR)
        Me.TabPage4.Controls.Add(Me.DCProgettoR)
        Me.TabPage4.Controls.Add(Me.Label37)
        Me.TabPage4.Controls.Add(Me.DcContoR)
        Me.TabPage4.Controls.Add(Me.DataGridR)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1138, 613)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Restoration"
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(659, 61)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(103, 15)
        Me.Label38.TabIndex = 113
        Me.Label38.Text = "Selected Euro"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'S_EuroSelR
        '
        Me.S_EuroSelR.AcceptsReturn = True
        Me.S_EuroSelR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.S_EuroSelR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_EuroSelR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_EuroSelR.Location = New System.Drawing.Point(774, 58)
        Me.S_EuroSelR.MaxLength = 0
        Me.S_EuroSelR.Name = "S_EuroSelR"
        Me.S_EuroSelR.ReadOnly = True
        Me.S_EuroSelR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_EuroSelR.Size = New System.Drawing.Size(96, 20)
        Me.S_EuroSelR.TabIndex = 112
        Me.S_EuroSelR.TabStop = False
        Me.S_EuroSelR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(915, 36)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(93, 52)
        Me.Button4.TabIndex = 111
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(1037, 36)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(93, 52)
        Me.Button2.TabIndex = 110
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(410, 9)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(123, 15)
        Me.Label26.TabIndex = 109
        Me.Label26.Text = "Debitor/Creditor"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcContattoR
        '
        Me.DcContattoR.FormattingEnabled = True
        Me.DcContattoR.Location = New System.Drawing.Point(539, 6)
        Me.DcContattoR.Name = "DcContattoR"
        Me.DcContattoR.Size = New System.Drawing.Size(286, 21)
        Me.DcContattoR.TabIndex = 108
        '
        'Text1R
        '
        Me.Text1R.AcceptsReturn = True
        Me.Text1R.BackColor = System.Drawing.Color.White
        Me.Text1R.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1R.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1R.Location = New System.Drawing.Point(286, 58)
        Me.Text1R.MaxLength = 0
        Me.Text1R.Name = "Text1R"
        Me.Text1R.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1R.Size = New System.Drawing.Size(286, 20)
        Me.Text1R.TabIndex = 100
        Me.Text1R.TabStop = False
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(223, 61)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(57, 15)
        Me.Label34.TabIndex = 103
        Me.Label34.Text = "String"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(29, 36)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(81, 15)
        Me.Label35.TabIndex = 105
        Me.Label35.Text = "Project"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(29, 61)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(81, 15)
        Me.Label36.TabIndex = 104
        Me.Label36.Text = "Find Amount"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EuroprelieviR
        '
        Me.EuroprelieviR.AcceptsReturn = True
        Me.EuroprelieviR.BackColor = System.Drawing.Color.White
        Me.EuroprelieviR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EuroprelieviR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EuroprelieviR.Location = New System.Drawing.Point(116, 58)
        Me.EuroprelieviR.MaxLength = 0
        Me.EuroprelieviR.Name = "EuroprelieviR"
        Me.EuroprelieviR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EuroprelieviR.Size = New System.Drawing.Size(97, 20)
        Me.EuroprelieviR.TabIndex = 101
        Me.EuroprelieviR.TabStop = False
        Me.EuroprelieviR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCProgettoR
        '
        Me.DCProgettoR.FormattingEnabled = True
        Me.DCProgettoR.Location = New System.Drawing.Point(116, 33)
        Me.DCProgettoR.Name = "DCProgettoR"
        Me.DCProgettoR.Size = New System.Drawing.Size(286, 21)
        Me.DCProgettoR.TabIndex = 102
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(29, 9)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(81, 15)
        Me.Label37.TabIndex = 107
        Me.Label37.Text = "Account"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DcContoR
        '
        Me.DcContoR.FormattingEnabled = True
        Me.DcContoR.Location = New System.Drawing.Point(116, 6)
        Me.DcContoR.Name = "DcContoR"
        Me.DcContoR.Size = New System.Drawing.Size(286, 21)
        Me.DcContoR.TabIndex = 106
        '
        'Movimenti_Apertura
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1155, 668)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.[Default]
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "Movimenti_Apertura"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridSaldi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DataGridR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
