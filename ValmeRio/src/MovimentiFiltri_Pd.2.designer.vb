Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MovimentiFiltri_Pd))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGrid2 = New System.Windows.Forms.DataGridView
        Me.Check13 = New System.Windows.Forms.CheckBox
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command3 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command8 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.SaldoR = New System.Windows.Forms.TextBox
        Me.Command18 = New System.Windows.Forms.Button
        Me.ComboLingua = New System.Windows.Forms.ComboBox
        Me.Elenco = New System.Data.DataTable
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
        Me.SaldoE = New System.Windows.Forms.TextBox
        Me.SaldoV = New System.Windows.Forms.TextBox
        Me.ElencoS = New System.Data.DataTable
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Check7 = New System.Windows.Forms.CheckBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.DcTipo1 = New System.Windows.Forms.ComboBox
        Me.DataContatti = New System.Windows.Forms.ComboBox
        Me.DataConti = New System.Windows.Forms.ComboBox
        Me.DataBItem = New System.Windows.Forms.ComboBox
        Me.DataCombo1 = New System.Windows.Forms.ComboBox
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.RadioButton0 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.Check6 = New System.Windows.Forms.CheckBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.DCValute = New System.Windows.Forms.ComboBox
        Me.Check4 = New System.Windows.Forms.CheckBox
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.DataInizio = New System.Windows.Forms.TextBox
        Me.DataFine = New System.Windows.Forms.TextBox
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Check17 = New System.Windows.Forms.CheckBox
        Me.Check16 = New System.Windows.Forms.CheckBox
        Me.Check15 = New System.Windows.Forms.CheckBox
        Me.Check14 = New System.Windows.Forms.CheckBox
        Me.Check12 = New System.Windows.Forms.CheckBox
        Me.Check11 = New System.Windows.Forms.CheckBox
        Me.Check10 = New System.Windows.Forms.CheckBox
        Me.Check8 = New System.Windows.Forms.CheckBox
        Me.Check9 = New System.Windows.Forms.CheckBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.DCSedeAmm = New System.Windows.Forms.ComboBox
        Me.DCSedeComp = New System.Windows.Forms.ComboBox
        Me.N_Fine = New System.Windows.Forms.TextBox
        Me.N_Inizio = New System.Windows.Forms.TextBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DCSede = New System.Windows.Forms.ComboBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.AvereRendiconto = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label86 = New System.Windows.Forms.Label
        Me.CheckOH = New System.Windows.Forms.CheckBox
        Me.Label85 = New System.Windows.Forms.Label
        Me.CheckInDir = New System.Windows.Forms.CheckBox
        Me.Label84 = New System.Windows.Forms.Label
        Me.CheckCDir = New System.Windows.Forms.CheckBox
        Me.Label83 = New System.Windows.Forms.Label
        Me.CheckVD = New System.Windows.Forms.CheckBox
        Me.CheckPdC = New System.Windows.Forms.CheckBox
        Me.Label68 = New System.Windows.Forms.Label
        Me.CheckBox12 = New System.Windows.Forms.CheckBox
        Me.Label67 = New System.Windows.Forms.Label
        Me.Button13 = New System.Windows.Forms.Button
        Me.Label66 = New System.Windows.Forms.Label
        Me.CheckBoxAP = New System.Windows.Forms.CheckBox
        Me.Label65 = New System.Windows.Forms.Label
        Me.CheckTp = New System.Windows.Forms.CheckBox
        Me.Label64 = New System.Windows.Forms.Label
        Me.CheckBER = New System.Windows.Forms.CheckBox
        Me.Label62 = New System.Windows.Forms.Label
        Me.CheckAICS = New System.Windows.Forms.CheckBox
        Me.Label61 = New System.Windows.Forms.Label
        Me.CheckE = New System.Windows.Forms.CheckBox
        Me.CheckP = New System.Windows.Forms.CheckBox
        Me.PrintDgBotton = New System.Windows.Forms.Button
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.Label58 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.DcAreaBil = New System.Windows.Forms.ComboBox
        Me.Label63 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CheckCee = New System.Windows.Forms.CheckBox
        Me.DataComboCee = New System.Windows.Forms.ComboBox
        Me.Label56 = New System.Windows.Forms.Label
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox11 = New System.Windows.Forms.CheckBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label53 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label46 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.Button9 = New System.Windows.Forms.Button
        Me.Label52 = New System.Windows.Forms.Label
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.Button3 = New System.Windows.Forms.Button
        Me.SedeEc = New System.Windows.Forms.TextBox
        Me.ValutaEc = New System.Windows.Forms.TextBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.SaldoFinale = New System.Windows.Forms.TextBox
        Me.DataFine1 = New System.Windows.Forms.TextBox
        Me.DataInizio1 = New System.Windows.Forms.TextBox
        Me.Conto = New System.Windows.Forms.TextBox
        Me.Command24 = New System.Windows.Forms.Button
        Me.Label57 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.CheckPartners = New System.Windows.Forms.CheckBox
        Me.CheckErr11 = New System.Windows.Forms.CheckBox
        Me.Label82 = New System.Windows.Forms.Label
        Me.DcSedeErr = New System.Windows.Forms.ComboBox
        Me.Label81 = New System.Windows.Forms.Label
        Me.DcProgettoErr = New System.Windows.Forms.ComboBox
        Me.Label69 = New System.Windows.Forms.Label
        Me.CheckErr7 = New System.Windows.Forms.CheckBox
        Me.CheckErr10 = New System.Windows.Forms.CheckBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.CheckErrT = New System.Windows.Forms.CheckBox
        Me.CheckErr3 = New System.Windows.Forms.CheckBox
        Me.CheckErr8 = New System.Windows.Forms.CheckBox
        Me.CheckErr6 = New System.Windows.Forms.CheckBox
        Me.CheckErr5 = New System.Windows.Forms.CheckBox
        Me.CheckErr4 = New System.Windows.Forms.CheckBox
        Me.CheckErr9 = New System.Windows.Forms.CheckBox
        Me.CheckErr2 = New System.Windows.Forms.CheckBox
        Me.CheckErr1 = New System.Windows.Forms.CheckBox
        Me.Label71 = New System.Windows.Forms.Label
        Me.Label72 = New System.Windows.Forms.Label
        Me.Label73 = New System.Windows.Forms.Label
        Me.Label74 = New System.Windows.Forms.Label
        Me.Label75 = New System.Windows.Forms.Label
        Me.Label76 = New System.Windows.Forms.Label
        Me.Label77 = New System.Windows.Forms.Label
        Me.Label78 = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.Label80 = New System.Windows.Forms.Label
        Me.DataGrid3 = New System.Windows.Forms.DataGridView
        Me.DataGridAICS = New System.Windows.Forms.DataGridView
        Me.DataGrid1 = New System.Windows.Forms.DataGridView
        Me.DataGridAC = New System.Windows.Forms.DataGridView
        Me.SaldoE1 = New System.Windows.Forms.TextBox
        Me.SaldoR1 = New System.Windows.Forms.TextBox
        Me.SaldoV1 = New System.Windows.Forms.TextBox
        Me.Label87 = New System.Windows.Forms.Label
        Me.Label88 = New System.Windows.Forms.Label
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ElencoS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridAICS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridAC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid2.ColumnHeadersHeight = 34
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(4, 301)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid2.RowHeadersWidth = 20
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 16
        Me.DataGrid2.RowTemplate.ReadOnly = True
        Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid2.ShowCellErrors = False
        Me.DataGrid2.ShowEditingIcon = False
        Me.DataGrid2.ShowRowErrors = False
        Me.DataGrid2.Size = New System.Drawing.Size(1284, 444)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 19
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Check13
        '
        Me.Check13.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check13.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check13.Location = New System.Drawing.Point(135, 39)
        Me.Check13.Name = "Check13"
        Me.Check13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check13.Size = New System.Drawing.Size(15, 15)
        Me.Check13.TabIndex = 17
        Me.Check13.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1121, 33)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(81, 63)
        Me.Command4.TabIndex = 16
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(1208, 98)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(81, 63)
        Me.Command3.TabIndex = 15
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(1120, 163)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(81, 63)
        Me.Command2.TabIndex = 14
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1121, 98)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(81, 63)
        Me.Command8.TabIndex = 13
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(1207, 33)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(81, 63)
        Me.Command1.TabIndex = 12
        Me.Command1.Text = "Distribute"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'SaldoR
        '
        Me.SaldoR.AcceptsReturn = True
        Me.SaldoR.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoR.Location = New System.Drawing.Point(1156, 275)
        Me.SaldoR.MaxLength = 0
        Me.SaldoR.Name = "SaldoR"
        Me.SaldoR.ReadOnly = True
        Me.SaldoR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoR.Size = New System.Drawing.Size(133, 20)
        Me.SaldoR.TabIndex = 11
        Me.SaldoR.TabStop = False
        Me.SaldoR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.Location = New System.Drawing.Point(1207, 163)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(81, 63)
        Me.Command18.TabIndex = 4
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command18.UseVisualStyleBackColor = False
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
        Me.ComboLingua.TabIndex = 2
        Me.ComboLingua.Text = "IT"
        Me.ComboLingua.Visible = False
        '
        'SaldoE
        '
        Me.SaldoE.AcceptsReturn = True
        Me.SaldoE.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoE.Location = New System.Drawing.Point(1012, 275)
        Me.SaldoE.MaxLength = 0
        Me.SaldoE.Name = "SaldoE"
        Me.SaldoE.ReadOnly = True
        Me.SaldoE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoE.Size = New System.Drawing.Size(141, 20)
        Me.SaldoE.TabIndex = 8
        Me.SaldoE.TabStop = False
        Me.SaldoE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoV
        '
        Me.SaldoV.AcceptsReturn = True
        Me.SaldoV.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoV.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoV.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoV.Location = New System.Drawing.Point(868, 275)
        Me.SaldoV.MaxLength = 0
        Me.SaldoV.Name = "SaldoV"
        Me.SaldoV.ReadOnly = True
        Me.SaldoV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoV.Size = New System.Drawing.Size(141, 20)
        Me.SaldoV.TabIndex = 9
        Me.SaldoV.TabStop = False
        Me.SaldoV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioButton2
        '
        Me.RadioButton2.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton2.Location = New System.Drawing.Point(313, 82)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton2.Size = New System.Drawing.Size(17, 17)
        Me.RadioButton2.TabIndex = 32
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.UseVisualStyleBackColor = False
        '
        'RadioButton1
        '
        Me.RadioButton1.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton1.Location = New System.Drawing.Point(216, 82)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton1.Size = New System.Drawing.Size(17, 17)
        Me.RadioButton1.TabIndex = 33
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = False
        '
        'RadioButton3
        '
        Me.RadioButton3.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton3.Location = New System.Drawing.Point(282, 12)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton3.Size = New System.Drawing.Size(17, 17)
        Me.RadioButton3.TabIndex = 44
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.UseVisualStyleBackColor = False
        '
        'Check7
        '
        Me.Check7.BackColor = System.Drawing.SystemColors.Control
        Me.Check7.Checked = True
        Me.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check7.Location = New System.Drawing.Point(393, 41)
        Me.Check7.Name = "Check7"
        Me.Check7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check7.Size = New System.Drawing.Size(15, 15)
        Me.Check7.TabIndex = 43
        Me.Check7.UseVisualStyleBackColor = False
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(337, 73)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(117, 26)
        Me.Label28.TabIndex = 37
        Me.Label28.Text = "Budget Lines is present"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(6, 62)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(281, 17)
        Me.Label22.TabIndex = 38
        Me.Label22.Text = "Budget Item"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(6, 82)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(105, 17)
        Me.Label25.TabIndex = 39
        Me.Label25.Text = "Digits - B.Items"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(138, 82)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(73, 17)
        Me.Label24.TabIndex = 40
        Me.Label24.Text = "A---->Z"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(238, 82)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(70, 17)
        Me.Label26.TabIndex = 41
        Me.Label26.Text = "Clear filters"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(6, 22)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(196, 17)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Project"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(337, 21)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(117, 19)
        Me.Label30.TabIndex = 50
        Me.Label30.Text = "Projects by Branch"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(4, 44)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(97, 17)
        Me.Label20.TabIndex = 51
        Me.Label20.Text = "Debits/Credits"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(116, 12)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(157, 17)
        Me.Label18.TabIndex = 52
        Me.Label18.Text = "Show : Digit Account"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(302, 12)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(121, 17)
        Me.Label17.TabIndex = 53
        Me.Label17.Text = "A---->Z"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(17, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(65, 17)
        Me.Label1.TabIndex = 54
        Me.Label1.Text = "Account"
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(455, 12)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(87, 35)
        Me.Label29.TabIndex = 70
        Me.Label29.Text = "Name is present"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DcTipo1
        '
        Me.DcTipo1.FormattingEnabled = True
        Me.DcTipo1.Location = New System.Drawing.Point(112, 21)
        Me.DcTipo1.Name = "DcTipo1"
        Me.DcTipo1.Size = New System.Drawing.Size(340, 21)
        Me.DcTipo1.TabIndex = 48
        '
        'DataContatti
        '
        Me.DataContatti.FormattingEnabled = True
        Me.DataContatti.Location = New System.Drawing.Point(112, 42)
        Me.DataContatti.Name = "DataContatti"
        Me.DataContatti.Size = New System.Drawing.Size(340, 21)
        Me.DataContatti.TabIndex = 47
        '
        'DataConti
        '
        Me.DataConti.FormattingEnabled = True
        Me.DataConti.Location = New System.Drawing.Point(116, 29)
        Me.DataConti.Name = "DataConti"
        Me.DataConti.Size = New System.Drawing.Size(395, 21)
        Me.DataConti.TabIndex = 46
        '
        'DataBItem
        '
        Me.DataBItem.FormattingEnabled = True
        Me.DataBItem.Location = New System.Drawing.Point(6, 101)
        Me.DataBItem.Name = "DataBItem"
        Me.DataBItem.Size = New System.Drawing.Size(358, 21)
        Me.DataBItem.TabIndex = 36
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(6, 38)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(325, 21)
        Me.DataCombo1.TabIndex = 35
        '
        'Check5
        '
        Me.Check5.BackColor = System.Drawing.SystemColors.Control
        Me.Check5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check5.Location = New System.Drawing.Point(393, 104)
        Me.Check5.Name = "Check5"
        Me.Check5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check5.Size = New System.Drawing.Size(15, 15)
        Me.Check5.TabIndex = 31
        Me.Check5.UseVisualStyleBackColor = False
        '
        'RadioButton0
        '
        Me.RadioButton0.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton0.Checked = True
        Me.RadioButton0.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton0.Location = New System.Drawing.Point(116, 82)
        Me.RadioButton0.Name = "RadioButton0"
        Me.RadioButton0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton0.Size = New System.Drawing.Size(17, 17)
        Me.RadioButton0.TabIndex = 34
        Me.RadioButton0.TabStop = True
        Me.RadioButton0.UseVisualStyleBackColor = False
        '
        'RadioButton4
        '
        Me.RadioButton4.BackColor = System.Drawing.SystemColors.Control
        Me.RadioButton4.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadioButton4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton4.Location = New System.Drawing.Point(429, 12)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadioButton4.Size = New System.Drawing.Size(17, 17)
        Me.RadioButton4.TabIndex = 45
        Me.RadioButton4.UseVisualStyleBackColor = False
        '
        'Check6
        '
        Me.Check6.BackColor = System.Drawing.SystemColors.Control
        Me.Check6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check6.Location = New System.Drawing.Point(490, 45)
        Me.Check6.Name = "Check6"
        Me.Check6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check6.Size = New System.Drawing.Size(15, 15)
        Me.Check6.TabIndex = 69
        Me.Check6.UseVisualStyleBackColor = False
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(3, 25)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(105, 17)
        Me.Label33.TabIndex = 49
        Me.Label33.Text = "Kind Deb/Creditor"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(672, 81)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(125, 15)
        Me.Label27.TabIndex = 59
        Me.Label27.Text = "Un-Checked"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(169, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(43, 17)
        Me.Label16.TabIndex = 61
        Me.Label16.Text = "To"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(12, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(64, 17)
        Me.Label4.TabIndex = 62
        Me.Label4.Text = "From"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(478, 60)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(180, 15)
        Me.Label19.TabIndex = 66
        Me.Label19.Text = "Use Summary Date"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(478, 39)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(180, 15)
        Me.Label14.TabIndex = 67
        Me.Label14.Text = "Exclude Closures"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(654, 275)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(75, 19)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Currency"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(729, 274)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(60, 21)
        Me.DCValute.TabIndex = 65
        '
        'Check4
        '
        Me.Check4.BackColor = System.Drawing.SystemColors.Control
        Me.Check4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check4.Location = New System.Drawing.Point(799, 81)
        Me.Check4.Name = "Check4"
        Me.Check4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check4.Size = New System.Drawing.Size(14, 15)
        Me.Check4.TabIndex = 55
        Me.Check4.UseVisualStyleBackColor = False
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.SystemColors.Control
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check3.Location = New System.Drawing.Point(658, 81)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(14, 15)
        Me.Check3.TabIndex = 56
        Me.Check3.UseVisualStyleBackColor = False
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(79, 6)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(70, 20)
        Me.DataInizio.TabIndex = 0
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(218, 6)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(70, 20)
        Me.DataFine.TabIndex = 1
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(658, 62)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(14, 15)
        Me.Check2.TabIndex = 63
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(658, 39)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(14, 15)
        Me.Check1.TabIndex = 64
        Me.Check1.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(478, 81)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(180, 15)
        Me.Label23.TabIndex = 60
        Me.Label23.Text = "Checked"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label41.Location = New System.Drawing.Point(12, 18)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(115, 17)
        Me.Label41.TabIndex = 80
        Me.Label41.Text = "Chart of Accounts"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label39.Location = New System.Drawing.Point(156, 40)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(115, 17)
        Me.Label39.TabIndex = 82
        Me.Label39.Text = "By Budget Line"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label38.Location = New System.Drawing.Point(156, 18)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(115, 17)
        Me.Label38.TabIndex = 83
        Me.Label38.Text = "By Deb/Creditor"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label36.Location = New System.Drawing.Point(156, 86)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(115, 17)
        Me.Label36.TabIndex = 84
        Me.Label36.Text = "By Field"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label35.Location = New System.Drawing.Point(12, 86)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(115, 17)
        Me.Label35.TabIndex = 85
        Me.Label35.Text = "By Branch"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label34.Location = New System.Drawing.Point(12, 62)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(115, 17)
        Me.Label34.TabIndex = 86
        Me.Label34.Text = "By Currency"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label31.Location = New System.Drawing.Point(12, 40)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(115, 17)
        Me.Label31.TabIndex = 87
        Me.Label31.Text = "By Project"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label32.Location = New System.Drawing.Point(12, 56)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(137, 17)
        Me.Label32.TabIndex = 88
        Me.Label32.Text = "Balance <> 0"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label32.Visible = False
        '
        'Check17
        '
        Me.Check17.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check17.Checked = True
        Me.Check17.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check17.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check17.Location = New System.Drawing.Point(133, 18)
        Me.Check17.Name = "Check17"
        Me.Check17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check17.Size = New System.Drawing.Size(14, 17)
        Me.Check17.TabIndex = 71
        Me.Check17.UseVisualStyleBackColor = False
        '
        'Check16
        '
        Me.Check16.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check16.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check16.Location = New System.Drawing.Point(277, 62)
        Me.Check16.Name = "Check16"
        Me.Check16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check16.Size = New System.Drawing.Size(14, 17)
        Me.Check16.TabIndex = 72
        Me.Check16.UseVisualStyleBackColor = False
        '
        'Check15
        '
        Me.Check15.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check15.Checked = True
        Me.Check15.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check15.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check15.Location = New System.Drawing.Point(277, 40)
        Me.Check15.Name = "Check15"
        Me.Check15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check15.Size = New System.Drawing.Size(14, 17)
        Me.Check15.TabIndex = 73
        Me.Check15.UseVisualStyleBackColor = False
        '
        'Check14
        '
        Me.Check14.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check14.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check14.Location = New System.Drawing.Point(277, 18)
        Me.Check14.Name = "Check14"
        Me.Check14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check14.Size = New System.Drawing.Size(14, 17)
        Me.Check14.TabIndex = 74
        Me.Check14.UseVisualStyleBackColor = False
        '
        'Check12
        '
        Me.Check12.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check12.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check12.Location = New System.Drawing.Point(277, 86)
        Me.Check12.Name = "Check12"
        Me.Check12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check12.Size = New System.Drawing.Size(14, 17)
        Me.Check12.TabIndex = 75
        Me.Check12.UseVisualStyleBackColor = False
        '
        'Check11
        '
        Me.Check11.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check11.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check11.Location = New System.Drawing.Point(133, 86)
        Me.Check11.Name = "Check11"
        Me.Check11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check11.Size = New System.Drawing.Size(14, 17)
        Me.Check11.TabIndex = 76
        Me.Check11.UseVisualStyleBackColor = False
        '
        'Check10
        '
        Me.Check10.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check10.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check10.Location = New System.Drawing.Point(133, 40)
        Me.Check10.Name = "Check10"
        Me.Check10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check10.Size = New System.Drawing.Size(14, 17)
        Me.Check10.TabIndex = 77
        Me.Check10.UseVisualStyleBackColor = False
        '
        'Check8
        '
        Me.Check8.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check8.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check8.Location = New System.Drawing.Point(133, 62)
        Me.Check8.Name = "Check8"
        Me.Check8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check8.Size = New System.Drawing.Size(14, 17)
        Me.Check8.TabIndex = 78
        Me.Check8.UseVisualStyleBackColor = False
        '
        'Check9
        '
        Me.Check9.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check9.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check9.Location = New System.Drawing.Point(135, 56)
        Me.Check9.Name = "Check9"
        Me.Check9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check9.Size = New System.Drawing.Size(17, 17)
        Me.Check9.TabIndex = 79
        Me.Check9.UseVisualStyleBackColor = False
        Me.Check9.Visible = False
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label40.Location = New System.Drawing.Point(156, 62)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(115, 17)
        Me.Label40.TabIndex = 81
        Me.Label40.Text = "By Report Currency"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(447, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(80, 17)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "End Nr."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(287, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(78, 17)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Starting Nr."
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(15, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(105, 17)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Admin"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(15, 47)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(105, 17)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Competence"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(15, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(105, 17)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Enter Book-Keeping"
        '
        'DCSedeAmm
        '
        Me.DCSedeAmm.FormattingEnabled = True
        Me.DCSedeAmm.Location = New System.Drawing.Point(127, 69)
        Me.DCSedeAmm.Name = "DCSedeAmm"
        Me.DCSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.DCSedeAmm.TabIndex = 25
        '
        'DCSedeComp
        '
        Me.DCSedeComp.FormattingEnabled = True
        Me.DCSedeComp.Location = New System.Drawing.Point(127, 45)
        Me.DCSedeComp.Name = "DCSedeComp"
        Me.DCSedeComp.Size = New System.Drawing.Size(153, 21)
        Me.DCSedeComp.TabIndex = 24
        '
        'N_Fine
        '
        Me.N_Fine.AcceptsReturn = True
        Me.N_Fine.BackColor = System.Drawing.Color.White
        Me.N_Fine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Fine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Fine.Location = New System.Drawing.Point(533, 20)
        Me.N_Fine.MaxLength = 0
        Me.N_Fine.Name = "N_Fine"
        Me.N_Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Fine.Size = New System.Drawing.Size(73, 20)
        Me.N_Fine.TabIndex = 21
        Me.N_Fine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'N_Inizio
        '
        Me.N_Inizio.AcceptsReturn = True
        Me.N_Inizio.BackColor = System.Drawing.Color.White
        Me.N_Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Inizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Inizio.Location = New System.Drawing.Point(371, 20)
        Me.N_Inizio.MaxLength = 0
        Me.N_Inizio.Name = "N_Inizio"
        Me.N_Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Inizio.Size = New System.Drawing.Size(73, 20)
        Me.N_Inizio.TabIndex = 22
        Me.N_Inizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label37.Location = New System.Drawing.Point(12, 39)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(140, 17)
        Me.Label37.TabIndex = 18
        Me.Label37.Text = "Viewe Balances"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-138, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1569, 28)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Accounting records"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(868, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(141, 17)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Currency"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(1012, 226)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(141, 17)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Euro"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(1156, 226)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(118, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Report"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DCSede)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.DCSedeAmm)
        Me.GroupBox1.Controls.Add(Me.DCSedeComp)
        Me.GroupBox1.Controls.Add(Me.N_Fine)
        Me.GroupBox1.Controls.Add(Me.N_Inizio)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(619, 109)
        Me.GroupBox1.TabIndex = 74
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Branches"
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(128, 20)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(153, 21)
        Me.DCSede.TabIndex = 31
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox2.Location = New System.Drawing.Point(658, 102)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox2.Size = New System.Drawing.Size(14, 15)
        Me.CheckBox2.TabIndex = 77
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(478, 102)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(180, 15)
        Me.Label44.TabIndex = 78
        Me.Label44.Text = "Show Report"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.White
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(119, 274)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(310, 20)
        Me.Text1.TabIndex = 73
        Me.Text1.TabStop = False
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(8, 275)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(111, 19)
        Me.Label42.TabIndex = 74
        Me.Label42.Text = "Find String"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AvereRendiconto
        '
        Me.AvereRendiconto.AcceptsReturn = True
        Me.AvereRendiconto.BackColor = System.Drawing.Color.White
        Me.AvereRendiconto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AvereRendiconto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AvereRendiconto.Location = New System.Drawing.Point(537, 274)
        Me.AvereRendiconto.Margin = New System.Windows.Forms.Padding(4)
        Me.AvereRendiconto.MaxLength = 0
        Me.AvereRendiconto.Name = "AvereRendiconto"
        Me.AvereRendiconto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AvereRendiconto.Size = New System.Drawing.Size(117, 20)
        Me.AvereRendiconto.TabIndex = 71
        Me.AvereRendiconto.TabStop = False
        Me.AvereRendiconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(429, 275)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(108, 19)
        Me.Label9.TabIndex = 72
        Me.Label9.Text = "Find Amount"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(478, 123)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(180, 15)
        Me.Label43.TabIndex = 76
        Me.Label43.Text = "Show BADGEs Name"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox1
        '
        Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1.Location = New System.Drawing.Point(658, 123)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox1.Size = New System.Drawing.Size(14, 15)
        Me.CheckBox1.TabIndex = 75
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.GroupBox3.Controls.Add(Me.Label38)
        Me.GroupBox3.Controls.Add(Me.Label36)
        Me.GroupBox3.Controls.Add(Me.Label39)
        Me.GroupBox3.Controls.Add(Me.Label41)
        Me.GroupBox3.Controls.Add(Me.Check16)
        Me.GroupBox3.Controls.Add(Me.Check14)
        Me.GroupBox3.Controls.Add(Me.Check12)
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.Label40)
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.Check15)
        Me.GroupBox3.Controls.Add(Me.Check17)
        Me.GroupBox3.Controls.Add(Me.Check11)
        Me.GroupBox3.Controls.Add(Me.Check10)
        Me.GroupBox3.Controls.Add(Me.Check8)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(158, 39)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(303, 107)
        Me.GroupBox3.TabIndex = 89
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Columns"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Location = New System.Drawing.Point(4, 37)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1111, 193)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label86)
        Me.TabPage1.Controls.Add(Me.CheckOH)
        Me.TabPage1.Controls.Add(Me.Label85)
        Me.TabPage1.Controls.Add(Me.CheckInDir)
        Me.TabPage1.Controls.Add(Me.Label84)
        Me.TabPage1.Controls.Add(Me.CheckCDir)
        Me.TabPage1.Controls.Add(Me.Label83)
        Me.TabPage1.Controls.Add(Me.CheckVD)
        Me.TabPage1.Controls.Add(Me.CheckPdC)
        Me.TabPage1.Controls.Add(Me.Label68)
        Me.TabPage1.Controls.Add(Me.CheckBox12)
        Me.TabPage1.Controls.Add(Me.Label67)
        Me.TabPage1.Controls.Add(Me.Button13)
        Me.TabPage1.Controls.Add(Me.Label66)
        Me.TabPage1.Controls.Add(Me.CheckBoxAP)
        Me.TabPage1.Controls.Add(Me.Label65)
        Me.TabPage1.Controls.Add(Me.CheckTp)
        Me.TabPage1.Controls.Add(Me.Label64)
        Me.TabPage1.Controls.Add(Me.CheckBER)
        Me.TabPage1.Controls.Add(Me.Label62)
        Me.TabPage1.Controls.Add(Me.CheckAICS)
        Me.TabPage1.Controls.Add(Me.Label61)
        Me.TabPage1.Controls.Add(Me.CheckE)
        Me.TabPage1.Controls.Add(Me.CheckP)
        Me.TabPage1.Controls.Add(Me.PrintDgBotton)
        Me.TabPage1.Controls.Add(Me.CheckBox9)
        Me.TabPage1.Controls.Add(Me.Label51)
        Me.TabPage1.Controls.Add(Me.CheckBox2)
        Me.TabPage1.Controls.Add(Me.Label44)
        Me.TabPage1.Controls.Add(Me.Check9)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Label43)
        Me.TabPage1.Controls.Add(Me.Check1)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Check2)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.Check3)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.Check4)
        Me.TabPage1.Controls.Add(Me.DataFine)
        Me.TabPage1.Controls.Add(Me.DataInizio)
        Me.TabPage1.Controls.Add(Me.Check13)
        Me.TabPage1.Controls.Add(Me.Label37)
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.Label58)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.ForeColor = System.Drawing.Color.Navy
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Date and Flags"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label86
        '
        Me.Label86.BackColor = System.Drawing.SystemColors.Control
        Me.Label86.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label86.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label86.Location = New System.Drawing.Point(831, 144)
        Me.Label86.Name = "Label86"
        Me.Label86.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label86.Size = New System.Drawing.Size(109, 15)
        Me.Label86.TabIndex = 178
        Me.Label86.Text = "Admin Exp. Refunds"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckOH
        '
        Me.CheckOH.BackColor = System.Drawing.SystemColors.Control
        Me.CheckOH.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckOH.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckOH.Location = New System.Drawing.Point(946, 144)
        Me.CheckOH.Name = "CheckOH"
        Me.CheckOH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckOH.Size = New System.Drawing.Size(14, 15)
        Me.CheckOH.TabIndex = 177
        Me.CheckOH.UseVisualStyleBackColor = False
        '
        'Label85
        '
        Me.Label85.BackColor = System.Drawing.SystemColors.Control
        Me.Label85.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label85.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label85.Location = New System.Drawing.Point(688, 144)
        Me.Label85.Name = "Label85"
        Me.Label85.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label85.Size = New System.Drawing.Size(81, 15)
        Me.Label85.TabIndex = 176
        Me.Label85.Text = "Indirect costs"
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckInDir
        '
        Me.CheckInDir.BackColor = System.Drawing.SystemColors.Control
        Me.CheckInDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckInDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckInDir.Location = New System.Drawing.Point(799, 144)
        Me.CheckInDir.Name = "CheckInDir"
        Me.CheckInDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckInDir.Size = New System.Drawing.Size(14, 15)
        Me.CheckInDir.TabIndex = 175
        Me.CheckInDir.UseVisualStyleBackColor = False
        '
        'Label84
        '
        Me.Label84.BackColor = System.Drawing.SystemColors.Control
        Me.Label84.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label84.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label84.Location = New System.Drawing.Point(478, 144)
        Me.Label84.Name = "Label84"
        Me.Label84.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label84.Size = New System.Drawing.Size(81, 15)
        Me.Label84.TabIndex = 174
        Me.Label84.Text = "Direct Costs"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckCDir
        '
        Me.CheckCDir.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCDir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckCDir.Location = New System.Drawing.Point(658, 144)
        Me.CheckCDir.Name = "CheckCDir"
        Me.CheckCDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCDir.Size = New System.Drawing.Size(14, 15)
        Me.CheckCDir.TabIndex = 173
        Me.CheckCDir.UseVisualStyleBackColor = False
        '
        'Label83
        '
        Me.Label83.BackColor = System.Drawing.SystemColors.Control
        Me.Label83.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label83.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label83.Location = New System.Drawing.Point(675, 11)
        Me.Label83.Name = "Label83"
        Me.Label83.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label83.Size = New System.Drawing.Size(122, 15)
        Me.Label83.TabIndex = 172
        Me.Label83.Text = "Curr Available"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckVD
        '
        Me.CheckVD.BackColor = System.Drawing.SystemColors.Control
        Me.CheckVD.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckVD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckVD.Location = New System.Drawing.Point(799, 11)
        Me.CheckVD.Name = "CheckVD"
        Me.CheckVD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckVD.Size = New System.Drawing.Size(14, 15)
        Me.CheckVD.TabIndex = 171
        Me.CheckVD.UseVisualStyleBackColor = False
        '
        'CheckPdC
        '
        Me.CheckPdC.BackColor = System.Drawing.SystemColors.Control
        Me.CheckPdC.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckPdC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckPdC.Location = New System.Drawing.Point(868, 102)
        Me.CheckPdC.Name = "CheckPdC"
        Me.CheckPdC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckPdC.Size = New System.Drawing.Size(14, 15)
        Me.CheckPdC.TabIndex = 169
        Me.CheckPdC.UseVisualStyleBackColor = False
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.SystemColors.Control
        Me.Label68.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label68.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label68.Location = New System.Drawing.Point(672, 102)
        Me.Label68.Name = "Label68"
        Me.Label68.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label68.Size = New System.Drawing.Size(190, 15)
        Me.Label68.TabIndex = 170
        Me.Label68.Text = "MCA and B.Lines together"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckBox12
        '
        Me.CheckBox12.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox12.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox12.Location = New System.Drawing.Point(946, 123)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox12.Size = New System.Drawing.Size(14, 15)
        Me.CheckBox12.TabIndex = 167
        Me.CheckBox12.UseVisualStyleBackColor = False
        '
        'Label67
        '
        Me.Label67.BackColor = System.Drawing.SystemColors.Control
        Me.Label67.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label67.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label67.Location = New System.Drawing.Point(819, 123)
        Me.Label67.Name = "Label67"
        Me.Label67.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label67.Size = New System.Drawing.Size(125, 15)
        Me.Label67.TabIndex = 168
        Me.Label67.Text = "Creditors/Debtors only"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.SystemColors.Control
        Me.Button13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button13.Location = New System.Drawing.Point(957, 7)
        Me.Button13.Margin = New System.Windows.Forms.Padding(2)
        Me.Button13.Name = "Button13"
        Me.Button13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button13.Size = New System.Drawing.Size(141, 49)
        Me.Button13.TabIndex = 166
        Me.Button13.Text = "Convert Report"
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button13.UseVisualStyleBackColor = False
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.SystemColors.Control
        Me.Label66.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label66.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label66.Location = New System.Drawing.Point(813, 48)
        Me.Label66.Name = "Label66"
        Me.Label66.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label66.Size = New System.Drawing.Size(125, 15)
        Me.Label66.TabIndex = 104
        Me.Label66.Text = "Analysis by Project"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckBoxAP
        '
        Me.CheckBoxAP.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBoxAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBoxAP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBoxAP.Location = New System.Drawing.Point(938, 48)
        Me.CheckBoxAP.Name = "CheckBoxAP"
        Me.CheckBoxAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxAP.Size = New System.Drawing.Size(14, 15)
        Me.CheckBoxAP.TabIndex = 103
        Me.CheckBoxAP.UseVisualStyleBackColor = False
        '
        'Label65
        '
        Me.Label65.BackColor = System.Drawing.SystemColors.Control
        Me.Label65.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label65.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label65.Location = New System.Drawing.Point(503, 11)
        Me.Label65.Name = "Label65"
        Me.Label65.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label65.Size = New System.Drawing.Size(144, 15)
        Me.Label65.TabIndex = 102
        Me.Label65.Text = "Solo il Periodo Scelto"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckTp
        '
        Me.CheckTp.BackColor = System.Drawing.SystemColors.Control
        Me.CheckTp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckTp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckTp.Location = New System.Drawing.Point(658, 11)
        Me.CheckTp.Name = "CheckTp"
        Me.CheckTp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckTp.Size = New System.Drawing.Size(14, 15)
        Me.CheckTp.TabIndex = 101
        Me.CheckTp.UseVisualStyleBackColor = False
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.SystemColors.Control
        Me.Label64.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label64.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label64.Location = New System.Drawing.Point(317, 11)
        Me.Label64.Name = "Label64"
        Me.Label64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label64.Size = New System.Drawing.Size(144, 15)
        Me.Label64.TabIndex = 100
        Me.Label64.Text = "Simple Query"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckBER
        '
        Me.CheckBER.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBER.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBER.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBER.Location = New System.Drawing.Point(461, 11)
        Me.CheckBER.Name = "CheckBER"
        Me.CheckBER.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBER.Size = New System.Drawing.Size(14, 15)
        Me.CheckBER.TabIndex = 99
        Me.CheckBER.UseVisualStyleBackColor = False
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.SystemColors.Control
        Me.Label62.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label62.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label62.Location = New System.Drawing.Point(851, 68)
        Me.Label62.Name = "Label62"
        Me.Label62.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label62.Size = New System.Drawing.Size(81, 15)
        Me.Label62.TabIndex = 98
        Me.Label62.Text = "AICS"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckAICS
        '
        Me.CheckAICS.BackColor = System.Drawing.SystemColors.Control
        Me.CheckAICS.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckAICS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckAICS.Location = New System.Drawing.Point(938, 68)
        Me.CheckAICS.Name = "CheckAICS"
        Me.CheckAICS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckAICS.Size = New System.Drawing.Size(14, 15)
        Me.CheckAICS.TabIndex = 97
        Me.CheckAICS.UseVisualStyleBackColor = False
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.SystemColors.Control
        Me.Label61.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label61.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label61.Location = New System.Drawing.Point(813, 28)
        Me.Label61.Name = "Label61"
        Me.Label61.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label61.Size = New System.Drawing.Size(125, 15)
        Me.Label61.TabIndex = 96
        Me.Label61.Text = "Only P and L"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckE
        '
        Me.CheckE.BackColor = System.Drawing.SystemColors.Control
        Me.CheckE.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckE.Location = New System.Drawing.Point(938, 28)
        Me.CheckE.Name = "CheckE"
        Me.CheckE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckE.Size = New System.Drawing.Size(14, 15)
        Me.CheckE.TabIndex = 95
        Me.CheckE.UseVisualStyleBackColor = False
        '
        'CheckP
        '
        Me.CheckP.BackColor = System.Drawing.SystemColors.Control
        Me.CheckP.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckP.Location = New System.Drawing.Point(938, 8)
        Me.CheckP.Name = "CheckP"
        Me.CheckP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckP.Size = New System.Drawing.Size(14, 15)
        Me.CheckP.TabIndex = 93
        Me.CheckP.UseVisualStyleBackColor = False
        '
        'PrintDgBotton
        '
        Me.PrintDgBotton.BackColor = System.Drawing.SystemColors.Control
        Me.PrintDgBotton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrintDgBotton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrintDgBotton.Image = CType(resources.GetObject("PrintDgBotton.Image"), System.Drawing.Image)
        Me.PrintDgBotton.Location = New System.Drawing.Point(1005, 115)
        Me.PrintDgBotton.Margin = New System.Windows.Forms.Padding(2)
        Me.PrintDgBotton.Name = "PrintDgBotton"
        Me.PrintDgBotton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrintDgBotton.Size = New System.Drawing.Size(93, 47)
        Me.PrintDgBotton.TabIndex = 92
        Me.PrintDgBotton.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.PrintDgBotton.UseVisualStyleBackColor = False
        Me.PrintDgBotton.Visible = False
        '
        'CheckBox9
        '
        Me.CheckBox9.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox9.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox9.Location = New System.Drawing.Point(799, 123)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox9.Size = New System.Drawing.Size(14, 15)
        Me.CheckBox9.TabIndex = 90
        Me.CheckBox9.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox9.UseVisualStyleBackColor = False
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.SystemColors.Control
        Me.Label51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(672, 123)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(125, 15)
        Me.Label51.TabIndex = 91
        Me.Label51.Text = "Don't use BADGE"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.SystemColors.Control
        Me.Label58.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label58.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label58.Location = New System.Drawing.Point(811, 8)
        Me.Label58.Name = "Label58"
        Me.Label58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label58.Size = New System.Drawing.Size(125, 15)
        Me.Label58.TabIndex = 94
        Me.Label58.Text = "Only Financials"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.ForeColor = System.Drawing.Color.Navy
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Branch"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Sub Accounts"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.DcAreaBil)
        Me.GroupBox5.Controls.Add(Me.Label63)
        Me.GroupBox5.Controls.Add(Me.Check5)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.DataCombo1)
        Me.GroupBox5.Controls.Add(Me.Check7)
        Me.GroupBox5.Controls.Add(Me.RadioButton0)
        Me.GroupBox5.Controls.Add(Me.RadioButton1)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.DataBItem)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.RadioButton2)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.Label30)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox5.Location = New System.Drawing.Point(637, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(460, 155)
        Me.GroupBox5.TabIndex = 92
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Project"
        '
        'DcAreaBil
        '
        Me.DcAreaBil.BackColor = System.Drawing.Color.White
        Me.DcAreaBil.FormattingEnabled = True
        Me.DcAreaBil.Location = New System.Drawing.Point(111, 127)
        Me.DcAreaBil.Margin = New System.Windows.Forms.Padding(4)
        Me.DcAreaBil.Name = "DcAreaBil"
        Me.DcAreaBil.Size = New System.Drawing.Size(253, 21)
        Me.DcAreaBil.TabIndex = 80
        '
        'Label63
        '
        Me.Label63.BackColor = System.Drawing.SystemColors.Control
        Me.Label63.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label63.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label63.Location = New System.Drawing.Point(8, 131)
        Me.Label63.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label63.Size = New System.Drawing.Size(115, 13)
        Me.Label63.TabIndex = 81
        Me.Label63.Text = "Area Attività Bilanci"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckCee)
        Me.GroupBox4.Controls.Add(Me.DataComboCee)
        Me.GroupBox4.Controls.Add(Me.Label56)
        Me.GroupBox4.Controls.Add(Me.CheckBox3)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.RadioButton3)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.RadioButton4)
        Me.GroupBox4.Controls.Add(Me.DataConti)
        Me.GroupBox4.Controls.Add(Me.Label45)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(623, 76)
        Me.GroupBox4.TabIndex = 92
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Chart Of Accounts"
        '
        'CheckCee
        '
        Me.CheckCee.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCee.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckCee.Location = New System.Drawing.Point(554, 53)
        Me.CheckCee.Name = "CheckCee"
        Me.CheckCee.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCee.Size = New System.Drawing.Size(15, 15)
        Me.CheckCee.TabIndex = 99
        Me.CheckCee.UseVisualStyleBackColor = False
        '
        'DataComboCee
        '
        Me.DataComboCee.FormattingEnabled = True
        Me.DataComboCee.Location = New System.Drawing.Point(116, 50)
        Me.DataComboCee.Margin = New System.Windows.Forms.Padding(4)
        Me.DataComboCee.Name = "DataComboCee"
        Me.DataComboCee.Size = New System.Drawing.Size(395, 21)
        Me.DataComboCee.TabIndex = 97
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.SystemColors.Control
        Me.Label56.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label56.Location = New System.Drawing.Point(17, 52)
        Me.Label56.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label56.Size = New System.Drawing.Size(94, 16)
        Me.Label56.TabIndex = 98
        Me.Label56.Text = "Trial Balance Cee"
        '
        'CheckBox3
        '
        Me.CheckBox3.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox3.Location = New System.Drawing.Point(554, 32)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox3.Size = New System.Drawing.Size(15, 15)
        Me.CheckBox3.TabIndex = 91
        Me.CheckBox3.UseVisualStyleBackColor = False
        '
        'Label45
        '
        Me.Label45.BackColor = System.Drawing.SystemColors.Control
        Me.Label45.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(507, 13)
        Me.Label45.Name = "Label45"
        Me.Label45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label45.Size = New System.Drawing.Size(110, 15)
        Me.Label45.TabIndex = 92
        Me.Label45.Text = "Budget Lines is present"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox11)
        Me.GroupBox2.Controls.Add(Me.Check6)
        Me.GroupBox2.Controls.Add(Me.Label55)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.DcTipo1)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label33)
        Me.GroupBox2.Controls.Add(Me.DataContatti)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(6, 85)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(625, 73)
        Me.GroupBox2.TabIndex = 92
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Deb/Cred"
        '
        'CheckBox11
        '
        Me.CheckBox11.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox11.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox11.Location = New System.Drawing.Point(571, 45)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox11.Size = New System.Drawing.Size(15, 15)
        Me.CheckBox11.TabIndex = 71
        Me.CheckBox11.UseVisualStyleBackColor = False
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.SystemColors.Control
        Me.Label55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label55.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label55.Location = New System.Drawing.Point(536, 12)
        Me.Label55.Name = "Label55"
        Me.Label55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label55.Size = New System.Drawing.Size(87, 35)
        Me.Label55.TabIndex = 72
        Me.Label55.Text = "Exclude BADGE"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label53)
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Label46)
        Me.TabPage4.Controls.Add(Me.ComboBox1)
        Me.TabPage4.Controls.Add(Me.Label13)
        Me.TabPage4.Controls.Add(Me.CheckBox4)
        Me.TabPage4.Controls.Add(Me.Button1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Utility"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.SystemColors.Control
        Me.Label53.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label53.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label53.Location = New System.Drawing.Point(694, 131)
        Me.Label53.Name = "Label53"
        Me.Label53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label53.Size = New System.Drawing.Size(251, 17)
        Me.Label53.TabIndex = 71
        Me.Label53.Text = "Click On Tab to look at the grid....."
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(467, 48)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(104, 69)
        Me.Button2.TabIndex = 70
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.SystemColors.Control
        Me.Label46.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label46.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label46.Location = New System.Drawing.Point(68, 52)
        Me.Label46.Name = "Label46"
        Me.Label46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label46.Size = New System.Drawing.Size(105, 17)
        Me.Label46.TabIndex = 69
        Me.Label46.Text = "Competence"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(180, 48)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(153, 21)
        Me.ComboBox1.TabIndex = 68
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(68, 81)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(102, 17)
        Me.Label13.TabIndex = 67
        Me.Label13.Text = "Only Locally"
        '
        'CheckBox4
        '
        Me.CheckBox4.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox4.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox4.Location = New System.Drawing.Point(230, 81)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox4.Size = New System.Drawing.Size(14, 17)
        Me.CheckBox4.TabIndex = 66
        Me.CheckBox4.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(357, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(104, 69)
        Me.Button1.TabIndex = 65
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Button9)
        Me.TabPage5.Controls.Add(Me.Label52)
        Me.TabPage5.Controls.Add(Me.CheckBox10)
        Me.TabPage5.Controls.Add(Me.Label50)
        Me.TabPage5.Controls.Add(Me.CheckBox8)
        Me.TabPage5.Controls.Add(Me.Label49)
        Me.TabPage5.Controls.Add(Me.CheckBox7)
        Me.TabPage5.Controls.Add(Me.Label48)
        Me.TabPage5.Controls.Add(Me.CheckBox6)
        Me.TabPage5.Controls.Add(Me.Label47)
        Me.TabPage5.Controls.Add(Me.CheckBox5)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Branch/field"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.SystemColors.Control
        Me.Button9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button9.Location = New System.Drawing.Point(558, 43)
        Me.Button9.Name = "Button9"
        Me.Button9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button9.Size = New System.Drawing.Size(185, 63)
        Me.Button9.TabIndex = 91
        Me.Button9.Text = "Stored Procedure Field/HQ"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.SystemColors.Control
        Me.Label52.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label52.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label52.Location = New System.Drawing.Point(362, 69)
        Me.Label52.Name = "Label52"
        Me.Label52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label52.Size = New System.Drawing.Size(122, 17)
        Me.Label52.TabIndex = 90
        Me.Label52.Text = "Incomes Only"
        '
        'CheckBox10
        '
        Me.CheckBox10.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox10.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox10.Location = New System.Drawing.Point(490, 69)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox10.Size = New System.Drawing.Size(14, 14)
        Me.CheckBox10.TabIndex = 89
        Me.CheckBox10.UseVisualStyleBackColor = False
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.SystemColors.Control
        Me.Label50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label50.Location = New System.Drawing.Point(362, 43)
        Me.Label50.Name = "Label50"
        Me.Label50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label50.Size = New System.Drawing.Size(122, 17)
        Me.Label50.TabIndex = 88
        Me.Label50.Text = "Costs Only"
        '
        'CheckBox8
        '
        Me.CheckBox8.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox8.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox8.Location = New System.Drawing.Point(490, 43)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox8.Size = New System.Drawing.Size(14, 14)
        Me.CheckBox8.TabIndex = 87
        Me.CheckBox8.UseVisualStyleBackColor = False
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.SystemColors.Control
        Me.Label49.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label49.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label49.Location = New System.Drawing.Point(118, 95)
        Me.Label49.Name = "Label49"
        Me.Label49.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label49.Size = New System.Drawing.Size(122, 17)
        Me.Label49.TabIndex = 86
        Me.Label49.Text = "Mix Only"
        Me.Label49.Visible = False
        '
        'CheckBox7
        '
        Me.CheckBox7.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox7.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox7.Location = New System.Drawing.Point(246, 95)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox7.Size = New System.Drawing.Size(14, 14)
        Me.CheckBox7.TabIndex = 85
        Me.CheckBox7.UseVisualStyleBackColor = False
        Me.CheckBox7.Visible = False
        '
        'Label48
        '
        Me.Label48.BackColor = System.Drawing.SystemColors.Control
        Me.Label48.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label48.Location = New System.Drawing.Point(118, 69)
        Me.Label48.Name = "Label48"
        Me.Label48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label48.Size = New System.Drawing.Size(122, 17)
        Me.Label48.TabIndex = 84
        Me.Label48.Text = "HQ Only"
        '
        'CheckBox6
        '
        Me.CheckBox6.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox6.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox6.Location = New System.Drawing.Point(246, 69)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox6.Size = New System.Drawing.Size(14, 14)
        Me.CheckBox6.TabIndex = 83
        Me.CheckBox6.UseVisualStyleBackColor = False
        '
        'Label47
        '
        Me.Label47.BackColor = System.Drawing.SystemColors.Control
        Me.Label47.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label47.Location = New System.Drawing.Point(118, 43)
        Me.Label47.Name = "Label47"
        Me.Label47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label47.Size = New System.Drawing.Size(122, 17)
        Me.Label47.TabIndex = 82
        Me.Label47.Text = "Only Locally"
        '
        'CheckBox5
        '
        Me.CheckBox5.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox5.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox5.Location = New System.Drawing.Point(246, 43)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox5.Size = New System.Drawing.Size(14, 14)
        Me.CheckBox5.TabIndex = 81
        Me.CheckBox5.UseVisualStyleBackColor = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Button3)
        Me.TabPage6.Controls.Add(Me.SedeEc)
        Me.TabPage6.Controls.Add(Me.ValutaEc)
        Me.TabPage6.Controls.Add(Me.Label54)
        Me.TabPage6.Controls.Add(Me.SaldoFinale)
        Me.TabPage6.Controls.Add(Me.DataFine1)
        Me.TabPage6.Controls.Add(Me.DataInizio1)
        Me.TabPage6.Controls.Add(Me.Conto)
        Me.TabPage6.Controls.Add(Me.Command24)
        Me.TabPage6.Controls.Add(Me.Label57)
        Me.TabPage6.Controls.Add(Me.Label59)
        Me.TabPage6.Controls.Add(Me.Label60)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Cash Bank Reconciliation"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(900, 44)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(130, 62)
        Me.Button3.TabIndex = 73
        Me.Button3.Text = "Account reconciliation"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'SedeEc
        '
        Me.SedeEc.AcceptsReturn = True
        Me.SedeEc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SedeEc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SedeEc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SedeEc.Location = New System.Drawing.Point(13, 53)
        Me.SedeEc.MaxLength = 0
        Me.SedeEc.Name = "SedeEc"
        Me.SedeEc.ReadOnly = True
        Me.SedeEc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SedeEc.Size = New System.Drawing.Size(326, 20)
        Me.SedeEc.TabIndex = 72
        Me.SedeEc.TabStop = False
        Me.SedeEc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ValutaEc
        '
        Me.ValutaEc.AcceptsReturn = True
        Me.ValutaEc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ValutaEc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ValutaEc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ValutaEc.Location = New System.Drawing.Point(447, 86)
        Me.ValutaEc.Margin = New System.Windows.Forms.Padding(4)
        Me.ValutaEc.MaxLength = 0
        Me.ValutaEc.Name = "ValutaEc"
        Me.ValutaEc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ValutaEc.Size = New System.Drawing.Size(96, 20)
        Me.ValutaEc.TabIndex = 71
        Me.ValutaEc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.SystemColors.Control
        Me.Label54.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label54.Location = New System.Drawing.Point(362, 89)
        Me.Label54.Name = "Label54"
        Me.Label54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label54.Size = New System.Drawing.Size(72, 17)
        Me.Label54.TabIndex = 70
        Me.Label54.Text = "Currency"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SaldoFinale
        '
        Me.SaldoFinale.AcceptsReturn = True
        Me.SaldoFinale.BackColor = System.Drawing.SystemColors.Window
        Me.SaldoFinale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoFinale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoFinale.Location = New System.Drawing.Point(647, 84)
        Me.SaldoFinale.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoFinale.MaxLength = 0
        Me.SaldoFinale.Name = "SaldoFinale"
        Me.SaldoFinale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoFinale.Size = New System.Drawing.Size(107, 20)
        Me.SaldoFinale.TabIndex = 23
        Me.SaldoFinale.TabStop = False
        Me.SaldoFinale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFine1
        '
        Me.DataFine1.AcceptsReturn = True
        Me.DataFine1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataFine1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine1.Font = New System.Drawing.Font("Times New Roman", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataFine1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine1.Location = New System.Drawing.Point(243, 86)
        Me.DataFine1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine1.MaxLength = 0
        Me.DataFine1.Name = "DataFine1"
        Me.DataFine1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine1.Size = New System.Drawing.Size(96, 19)
        Me.DataFine1.TabIndex = 1
        Me.DataFine1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataInizio1
        '
        Me.DataInizio1.AcceptsReturn = True
        Me.DataInizio1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataInizio1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio1.Location = New System.Drawing.Point(105, 86)
        Me.DataInizio1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio1.MaxLength = 0
        Me.DataInizio1.Name = "DataInizio1"
        Me.DataInizio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio1.Size = New System.Drawing.Size(96, 20)
        Me.DataInizio1.TabIndex = 0
        Me.DataInizio1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Conto
        '
        Me.Conto.AcceptsReturn = True
        Me.Conto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Conto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Conto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Conto.Location = New System.Drawing.Point(13, 30)
        Me.Conto.MaxLength = 0
        Me.Conto.Name = "Conto"
        Me.Conto.ReadOnly = True
        Me.Conto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Conto.Size = New System.Drawing.Size(530, 20)
        Me.Conto.TabIndex = 10
        Me.Conto.TabStop = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(762, 44)
        Me.Command24.Margin = New System.Windows.Forms.Padding(4)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(130, 62)
        Me.Command24.TabIndex = 3
        Me.Command24.Text = "Bank Rechonciliation"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command24.UseVisualStyleBackColor = False
        '
        'Label57
        '
        Me.Label57.BackColor = System.Drawing.SystemColors.Control
        Me.Label57.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label57.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label57.Location = New System.Drawing.Point(551, 84)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label57.Size = New System.Drawing.Size(97, 22)
        Me.Label57.TabIndex = 22
        Me.Label57.Text = "Balance E/C"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label59
        '
        Me.Label59.BackColor = System.Drawing.SystemColors.Control
        Me.Label59.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label59.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label59.Location = New System.Drawing.Point(9, 87)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label59.Size = New System.Drawing.Size(55, 21)
        Me.Label59.TabIndex = 11
        Me.Label59.Text = "From"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.SystemColors.Control
        Me.Label60.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label60.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label60.Location = New System.Drawing.Point(211, 87)
        Me.Label60.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label60.Size = New System.Drawing.Size(44, 21)
        Me.Label60.TabIndex = 10
        Me.Label60.Text = "To"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.CheckPartners)
        Me.TabPage7.Controls.Add(Me.CheckErr11)
        Me.TabPage7.Controls.Add(Me.Label82)
        Me.TabPage7.Controls.Add(Me.DcSedeErr)
        Me.TabPage7.Controls.Add(Me.Label81)
        Me.TabPage7.Controls.Add(Me.DcProgettoErr)
        Me.TabPage7.Controls.Add(Me.Label69)
        Me.TabPage7.Controls.Add(Me.CheckErr7)
        Me.TabPage7.Controls.Add(Me.CheckErr10)
        Me.TabPage7.Controls.Add(Me.Label70)
        Me.TabPage7.Controls.Add(Me.CheckErrT)
        Me.TabPage7.Controls.Add(Me.CheckErr3)
        Me.TabPage7.Controls.Add(Me.CheckErr8)
        Me.TabPage7.Controls.Add(Me.CheckErr6)
        Me.TabPage7.Controls.Add(Me.CheckErr5)
        Me.TabPage7.Controls.Add(Me.CheckErr4)
        Me.TabPage7.Controls.Add(Me.CheckErr9)
        Me.TabPage7.Controls.Add(Me.CheckErr2)
        Me.TabPage7.Controls.Add(Me.CheckErr1)
        Me.TabPage7.Controls.Add(Me.Label71)
        Me.TabPage7.Controls.Add(Me.Label72)
        Me.TabPage7.Controls.Add(Me.Label73)
        Me.TabPage7.Controls.Add(Me.Label74)
        Me.TabPage7.Controls.Add(Me.Label75)
        Me.TabPage7.Controls.Add(Me.Label76)
        Me.TabPage7.Controls.Add(Me.Label77)
        Me.TabPage7.Controls.Add(Me.Label78)
        Me.TabPage7.Controls.Add(Me.Label79)
        Me.TabPage7.Controls.Add(Me.Label80)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(1103, 167)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Find Errors in Bookkeeping"
        '
        'CheckPartners
        '
        Me.CheckPartners.BackColor = System.Drawing.SystemColors.Control
        Me.CheckPartners.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckPartners.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckPartners.ForeColor = System.Drawing.Color.Navy
        Me.CheckPartners.Location = New System.Drawing.Point(48, 123)
        Me.CheckPartners.Name = "CheckPartners"
        Me.CheckPartners.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckPartners.Size = New System.Drawing.Size(325, 30)
        Me.CheckPartners.TabIndex = 63
        Me.CheckPartners.Text = "Check Errors Partners"
        Me.CheckPartners.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CheckPartners.UseVisualStyleBackColor = False
        '
        'CheckErr11
        '
        Me.CheckErr11.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr11.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr11.Location = New System.Drawing.Point(968, 105)
        Me.CheckErr11.Name = "CheckErr11"
        Me.CheckErr11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr11.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr11.TabIndex = 61
        Me.CheckErr11.UseVisualStyleBackColor = False
        '
        'Label82
        '
        Me.Label82.BackColor = System.Drawing.SystemColors.Control
        Me.Label82.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label82.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label82.Location = New System.Drawing.Point(869, 103)
        Me.Label82.Name = "Label82"
        Me.Label82.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label82.Size = New System.Drawing.Size(93, 17)
        Me.Label82.TabIndex = 62
        Me.Label82.Text = "Check BADGEs"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DcSedeErr
        '
        Me.DcSedeErr.FormattingEnabled = True
        Me.DcSedeErr.Location = New System.Drawing.Point(90, 39)
        Me.DcSedeErr.Name = "DcSedeErr"
        Me.DcSedeErr.Size = New System.Drawing.Size(153, 21)
        Me.DcSedeErr.TabIndex = 60
        '
        'Label81
        '
        Me.Label81.BackColor = System.Drawing.SystemColors.Control
        Me.Label81.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label81.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label81.Location = New System.Drawing.Point(17, 41)
        Me.Label81.Name = "Label81"
        Me.Label81.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label81.Size = New System.Drawing.Size(73, 17)
        Me.Label81.TabIndex = 59
        Me.Label81.Text = "Branch"
        '
        'DcProgettoErr
        '
        Me.DcProgettoErr.FormattingEnabled = True
        Me.DcProgettoErr.Location = New System.Drawing.Point(334, 39)
        Me.DcProgettoErr.Name = "DcProgettoErr"
        Me.DcProgettoErr.Size = New System.Drawing.Size(325, 21)
        Me.DcProgettoErr.TabIndex = 57
        Me.DcProgettoErr.Visible = False
        '
        'Label69
        '
        Me.Label69.BackColor = System.Drawing.SystemColors.Control
        Me.Label69.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label69.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label69.Location = New System.Drawing.Point(261, 41)
        Me.Label69.Name = "Label69"
        Me.Label69.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label69.Size = New System.Drawing.Size(73, 17)
        Me.Label69.TabIndex = 58
        Me.Label69.Text = "Project"
        Me.Label69.Visible = False
        '
        'CheckErr7
        '
        Me.CheckErr7.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr7.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr7.Location = New System.Drawing.Point(268, 87)
        Me.CheckErr7.Name = "CheckErr7"
        Me.CheckErr7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr7.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr7.TabIndex = 56
        Me.CheckErr7.UseVisualStyleBackColor = False
        '
        'CheckErr10
        '
        Me.CheckErr10.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr10.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr10.Location = New System.Drawing.Point(837, 104)
        Me.CheckErr10.Name = "CheckErr10"
        Me.CheckErr10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr10.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr10.TabIndex = 52
        Me.CheckErr10.UseVisualStyleBackColor = False
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.SystemColors.Control
        Me.Label70.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label70.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label70.Location = New System.Drawing.Point(653, 103)
        Me.Label70.Name = "Label70"
        Me.Label70.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label70.Size = New System.Drawing.Size(178, 17)
        Me.Label70.TabIndex = 53
        Me.Label70.Text = "Debit and Credit > 0"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckErrT
        '
        Me.CheckErrT.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErrT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErrT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErrT.Location = New System.Drawing.Point(268, 69)
        Me.CheckErrT.Name = "CheckErrT"
        Me.CheckErrT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErrT.Size = New System.Drawing.Size(15, 15)
        Me.CheckErrT.TabIndex = 49
        Me.CheckErrT.UseVisualStyleBackColor = False
        '
        'CheckErr3
        '
        Me.CheckErr3.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr3.Location = New System.Drawing.Point(458, 104)
        Me.CheckErr3.Name = "CheckErr3"
        Me.CheckErr3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr3.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr3.TabIndex = 47
        Me.CheckErr3.UseVisualStyleBackColor = False
        '
        'CheckErr8
        '
        Me.CheckErr8.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr8.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr8.Location = New System.Drawing.Point(837, 69)
        Me.CheckErr8.Name = "CheckErr8"
        Me.CheckErr8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr8.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr8.TabIndex = 45
        Me.CheckErr8.UseVisualStyleBackColor = False
        '
        'CheckErr6
        '
        Me.CheckErr6.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr6.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr6.Location = New System.Drawing.Point(630, 104)
        Me.CheckErr6.Name = "CheckErr6"
        Me.CheckErr6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr6.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr6.TabIndex = 41
        Me.CheckErr6.UseVisualStyleBackColor = False
        '
        'CheckErr5
        '
        Me.CheckErr5.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr5.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr5.Location = New System.Drawing.Point(630, 87)
        Me.CheckErr5.Name = "CheckErr5"
        Me.CheckErr5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr5.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr5.TabIndex = 40
        Me.CheckErr5.UseVisualStyleBackColor = False
        '
        'CheckErr4
        '
        Me.CheckErr4.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr4.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr4.Location = New System.Drawing.Point(630, 69)
        Me.CheckErr4.Name = "CheckErr4"
        Me.CheckErr4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr4.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr4.TabIndex = 39
        Me.CheckErr4.UseVisualStyleBackColor = False
        '
        'CheckErr9
        '
        Me.CheckErr9.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr9.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr9.Location = New System.Drawing.Point(837, 87)
        Me.CheckErr9.Name = "CheckErr9"
        Me.CheckErr9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr9.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr9.TabIndex = 37
        Me.CheckErr9.UseVisualStyleBackColor = False
        '
        'CheckErr2
        '
        Me.CheckErr2.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr2.Location = New System.Drawing.Point(458, 87)
        Me.CheckErr2.Name = "CheckErr2"
        Me.CheckErr2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr2.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr2.TabIndex = 35
        Me.CheckErr2.UseVisualStyleBackColor = False
        '
        'CheckErr1
        '
        Me.CheckErr1.BackColor = System.Drawing.SystemColors.Control
        Me.CheckErr1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckErr1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckErr1.Location = New System.Drawing.Point(458, 69)
        Me.CheckErr1.Name = "CheckErr1"
        Me.CheckErr1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckErr1.Size = New System.Drawing.Size(15, 15)
        Me.CheckErr1.TabIndex = 33
        Me.CheckErr1.UseVisualStyleBackColor = False
        '
        'Label71
        '
        Me.Label71.BackColor = System.Drawing.SystemColors.Control
        Me.Label71.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label71.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label71.Location = New System.Drawing.Point(57, 86)
        Me.Label71.Name = "Label71"
        Me.Label71.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label71.Size = New System.Drawing.Size(208, 17)
        Me.Label71.TabIndex = 51
        Me.Label71.Text = "All Excluding Check Conversion to Euro"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label72
        '
        Me.Label72.BackColor = System.Drawing.SystemColors.Control
        Me.Label72.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label72.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label72.Location = New System.Drawing.Point(120, 68)
        Me.Label72.Name = "Label72"
        Me.Label72.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label72.Size = New System.Drawing.Size(130, 17)
        Me.Label72.TabIndex = 50
        Me.Label72.Text = "Check all"
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label73
        '
        Me.Label73.BackColor = System.Drawing.SystemColors.Control
        Me.Label73.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label73.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label73.Location = New System.Drawing.Point(322, 103)
        Me.Label73.Name = "Label73"
        Me.Label73.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label73.Size = New System.Drawing.Size(130, 17)
        Me.Label73.TabIndex = 48
        Me.Label73.Text = "Amount in Euro is Missing"
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label74
        '
        Me.Label74.BackColor = System.Drawing.SystemColors.Control
        Me.Label74.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label74.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label74.Location = New System.Drawing.Point(653, 68)
        Me.Label74.Name = "Label74"
        Me.Label74.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label74.Size = New System.Drawing.Size(178, 17)
        Me.Label74.TabIndex = 46
        Me.Label74.Text = "Deb/Creditor code, exists and not needed"
        Me.Label74.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label75
        '
        Me.Label75.BackColor = System.Drawing.SystemColors.Control
        Me.Label75.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label75.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label75.Location = New System.Drawing.Point(482, 86)
        Me.Label75.Name = "Label75"
        Me.Label75.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label75.Size = New System.Drawing.Size(130, 17)
        Me.Label75.TabIndex = 44
        Me.Label75.Text = "Wrong project"
        Me.Label75.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label76
        '
        Me.Label76.BackColor = System.Drawing.SystemColors.Control
        Me.Label76.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label76.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label76.Location = New System.Drawing.Point(482, 103)
        Me.Label76.Name = "Label76"
        Me.Label76.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label76.Size = New System.Drawing.Size(130, 17)
        Me.Label76.TabIndex = 43
        Me.Label76.Text = "Missing Deb/cred."
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label77
        '
        Me.Label77.BackColor = System.Drawing.SystemColors.Control
        Me.Label77.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label77.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label77.Location = New System.Drawing.Point(482, 68)
        Me.Label77.Name = "Label77"
        Me.Label77.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label77.Size = New System.Drawing.Size(130, 17)
        Me.Label77.TabIndex = 42
        Me.Label77.Text = "Missing Account"
        Me.Label77.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label78
        '
        Me.Label78.BackColor = System.Drawing.SystemColors.Control
        Me.Label78.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label78.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label78.Location = New System.Drawing.Point(653, 86)
        Me.Label78.Name = "Label78"
        Me.Label78.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label78.Size = New System.Drawing.Size(178, 17)
        Me.Label78.TabIndex = 38
        Me.Label78.Text = "Required fields are missing"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label79
        '
        Me.Label79.BackColor = System.Drawing.SystemColors.Control
        Me.Label79.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label79.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label79.Location = New System.Drawing.Point(322, 86)
        Me.Label79.Name = "Label79"
        Me.Label79.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label79.Size = New System.Drawing.Size(130, 17)
        Me.Label79.TabIndex = 36
        Me.Label79.Text = "Check in Currency"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label80
        '
        Me.Label80.BackColor = System.Drawing.SystemColors.Control
        Me.Label80.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label80.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label80.Location = New System.Drawing.Point(322, 68)
        Me.Label80.Name = "Label80"
        Me.Label80.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label80.Size = New System.Drawing.Size(130, 17)
        Me.Label80.TabIndex = 34
        Me.Label80.Text = "Balance in Euro"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGrid3
        '
        Me.DataGrid3.AllowUserToAddRows = False
        Me.DataGrid3.AllowUserToDeleteRows = False
        Me.DataGrid3.AllowUserToOrderColumns = True
        Me.DataGrid3.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid3.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid3.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGrid3.ColumnHeadersHeight = 34
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid3.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGrid3.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid3.Location = New System.Drawing.Point(4, 301)
        Me.DataGrid3.Name = "DataGrid3"
        Me.DataGrid3.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGrid3.RowHeadersWidth = 20
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid3.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DataGrid3.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid3.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid3.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid3.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowTemplate.Height = 18
        Me.DataGrid3.RowTemplate.ReadOnly = True
        Me.DataGrid3.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid3.ShowCellErrors = False
        Me.DataGrid3.ShowEditingIcon = False
        Me.DataGrid3.ShowRowErrors = False
        Me.DataGrid3.Size = New System.Drawing.Size(1284, 444)
        Me.DataGrid3.StandardTab = True
        Me.DataGrid3.TabIndex = 91
        Me.DataGrid3.TabStop = False
        Me.DataGrid3.VirtualMode = True
        '
        'DataGridAICS
        '
        Me.DataGridAICS.AllowUserToAddRows = False
        Me.DataGridAICS.AllowUserToDeleteRows = False
        Me.DataGridAICS.AllowUserToOrderColumns = True
        Me.DataGridAICS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridAICS.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridAICS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridAICS.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridAICS.Location = New System.Drawing.Point(4, 301)
        Me.DataGridAICS.Name = "DataGridAICS"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridAICS.RowHeadersDefaultCellStyle = DataGridViewCellStyle11
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridAICS.RowsDefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridAICS.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridAICS.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridAICS.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridAICS.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridAICS.RowTemplate.Height = 24
        Me.DataGridAICS.Size = New System.Drawing.Size(1284, 444)
        Me.DataGridAICS.TabIndex = 93
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle14
        Me.DataGrid1.Location = New System.Drawing.Point(4, 301)
        Me.DataGrid1.Name = "DataGrid1"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 24
        Me.DataGrid1.Size = New System.Drawing.Size(1285, 444)
        Me.DataGrid1.TabIndex = 95
        '
        'DataGridAC
        '
        Me.DataGridAC.AllowUserToAddRows = False
        Me.DataGridAC.AllowUserToDeleteRows = False
        Me.DataGridAC.AllowUserToOrderColumns = True
        Me.DataGridAC.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridAC.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.DataGridAC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridAC.DefaultCellStyle = DataGridViewCellStyle17
        Me.DataGridAC.Location = New System.Drawing.Point(4, 301)
        Me.DataGridAC.Name = "DataGridAC"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridAC.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridAC.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridAC.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridAC.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridAC.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridAC.RowTemplate.Height = 24
        Me.DataGridAC.Size = New System.Drawing.Size(1284, 444)
        Me.DataGridAC.TabIndex = 96
        '
        'SaldoE1
        '
        Me.SaldoE1.AcceptsReturn = True
        Me.SaldoE1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoE1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoE1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoE1.Location = New System.Drawing.Point(1012, 249)
        Me.SaldoE1.MaxLength = 0
        Me.SaldoE1.Name = "SaldoE1"
        Me.SaldoE1.ReadOnly = True
        Me.SaldoE1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoE1.Size = New System.Drawing.Size(141, 20)
        Me.SaldoE1.TabIndex = 97
        Me.SaldoE1.TabStop = False
        Me.SaldoE1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoR1
        '
        Me.SaldoR1.AcceptsReturn = True
        Me.SaldoR1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoR1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoR1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoR1.Location = New System.Drawing.Point(1156, 249)
        Me.SaldoR1.MaxLength = 0
        Me.SaldoR1.Name = "SaldoR1"
        Me.SaldoR1.ReadOnly = True
        Me.SaldoR1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoR1.Size = New System.Drawing.Size(133, 20)
        Me.SaldoR1.TabIndex = 99
        Me.SaldoR1.TabStop = False
        Me.SaldoR1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoV1
        '
        Me.SaldoV1.AcceptsReturn = True
        Me.SaldoV1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoV1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoV1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoV1.Location = New System.Drawing.Point(868, 249)
        Me.SaldoV1.MaxLength = 0
        Me.SaldoV1.Name = "SaldoV1"
        Me.SaldoV1.ReadOnly = True
        Me.SaldoV1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoV1.Size = New System.Drawing.Size(141, 20)
        Me.SaldoV1.TabIndex = 98
        Me.SaldoV1.TabStop = False
        Me.SaldoV1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label87
        '
        Me.Label87.BackColor = System.Drawing.SystemColors.Control
        Me.Label87.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label87.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label87.Location = New System.Drawing.Point(795, 251)
        Me.Label87.Name = "Label87"
        Me.Label87.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label87.Size = New System.Drawing.Size(67, 17)
        Me.Label87.TabIndex = 100
        Me.Label87.Text = "Global"
        Me.Label87.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label88
        '
        Me.Label88.BackColor = System.Drawing.SystemColors.Control
        Me.Label88.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label88.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label88.Location = New System.Drawing.Point(795, 276)
        Me.Label88.Name = "Label88"
        Me.Label88.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label88.Size = New System.Drawing.Size(67, 17)
        Me.Label88.TabIndex = 101
        Me.Label88.Text = "Partial"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MovimentiFiltri_Pd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1293, 700)
        Me.Controls.Add(Me.Label88)
        Me.Controls.Add(Me.Label87)
        Me.Controls.Add(Me.SaldoE1)
        Me.Controls.Add(Me.SaldoR1)
        Me.Controls.Add(Me.SaldoV1)
        Me.Controls.Add(Me.DataGridAC)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.DataGridAICS)
        Me.Controls.Add(Me.DataGrid3)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.AvereRendiconto)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label42)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.SaldoE)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.SaldoR)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.SaldoV)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DataGrid2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "MovimentiFiltri_Pd"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ElencoS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridAICS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridAC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
