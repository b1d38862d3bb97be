Partial Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    'Nota: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportaFEIVA_ACQ))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DCProgetti = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.CommandClose = New System.Windows.Forms.Button()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Data_report = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DcContatti = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGrid3 = New System.Windows.Forms.DataGridView()
        Me.TFatt = New System.Windows.Forms.TextBox()
        Me.DataGrid4 = New System.Windows.Forms.DataGridView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DataDoc = New System.Windows.Forms.TextBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.RitCassa = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.RitFisc = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DataPag = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.DcConto = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.NomeFileImp = New System.Windows.Forms.TextBox()
        Me.TDettaglio = New System.Windows.Forms.TextBox()
        Me.TPiede = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TIvaDett = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TIvaPiede = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TImpDett = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TImpPiede = New System.Windows.Forms.TextBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.DCSezionale = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ConPag = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GG1 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Fax = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Indirizzopostaelettronica = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TelefonoUfficio = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.C_Corrente = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Cin = New System.Windows.Forms.TextBox()
        Me.Cab = New System.Windows.Forms.TextBox()
        Me.Abi = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GG = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Badge = New System.Windows.Forms.TextBox()
        Me.Intestatario = New System.Windows.Forms.TextBox()
        Me.IBAN = New System.Windows.Forms.TextBox()
        Me.p_iva = New System.Windows.Forms.TextBox()
        Me.Codice_fiscale = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.statooprovincia = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Cap = New System.Windows.Forms.TextBox()
        Me.Indirizzo = New System.Windows.Forms.TextBox()
        Me.Nomesocietà = New System.Windows.Forms.TextBox()
        Me.DataSede = New System.Windows.Forms.ComboBox()
        Me.DataPagamto = New System.Windows.Forms.ComboBox()
        Me.DataTipoAnagr = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.DataGrid6 = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.DataGrid5 = New System.Windows.Forms.DataGridView()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.DataGrid6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGrid5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DCProgetti
        '
        Me.DCProgetti.FormattingEnabled = True
        Me.DCProgetti.Location = New System.Drawing.Point(59, 48)
        Me.DCProgetti.Margin = New System.Windows.Forms.Padding(2)
        Me.DCProgetti.Name = "DCProgetti"
        Me.DCProgetti.Size = New System.Drawing.Size(210, 21)
        Me.DCProgetti.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(8, 51)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(47, 15)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Project"
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1239, 76)
        Me.Command8.Margin = New System.Windows.Forms.Padding(2)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(85, 55)
        Me.Command8.TabIndex = 16
        Me.Command8.UseVisualStyleBackColor = False
        '
        'CommandClose
        '
        Me.CommandClose.BackColor = System.Drawing.SystemColors.Control
        Me.CommandClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandClose.Image = CType(resources.GetObject("CommandClose.Image"), System.Drawing.Image)
        Me.CommandClose.Location = New System.Drawing.Point(1326, 76)
        Me.CommandClose.Name = "CommandClose"
        Me.CommandClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandClose.Size = New System.Drawing.Size(85, 55)
        Me.CommandClose.TabIndex = 22
        Me.CommandClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandClose.UseVisualStyleBackColor = False
        '
        'CommonDialog1Open
        '
        Me.CommonDialog1Open.FileName = "OpenFileDialog1"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(306, 73)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(87, 15)
        Me.Label3.TabIndex = 67
        Me.Label3.Text = "Inv. Date"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(178, 73)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(44, 15)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Date"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Data_report
        '
        Me.Data_report.AcceptsReturn = True
        Me.Data_report.BackColor = System.Drawing.SystemColors.Window
        Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data_report.Location = New System.Drawing.Point(398, 70)
        Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
        Me.Data_report.MaxLength = 0
        Me.Data_report.Name = "Data_report"
        Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_report.Size = New System.Drawing.Size(72, 20)
        Me.Data_report.TabIndex = 63
        Me.Data_report.TabStop = False
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(621, 48)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(137, 21)
        Me.ComboSedeAmm.TabIndex = 61
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(269, 51)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(105, 15)
        Me.Label22.TabIndex = 65
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Data
        '
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.SystemColors.Window
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data.Location = New System.Drawing.Point(229, 70)
        Me.Data.Margin = New System.Windows.Forms.Padding(4)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(72, 20)
        Me.Data.TabIndex = 62
        Me.Data.TabStop = False
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(374, 48)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(137, 21)
        Me.ComboSede.TabIndex = 60
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(511, 51)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(110, 15)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Field"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcContatti
        '
        Me.DcContatti.FormattingEnabled = True
        Me.DcContatti.Location = New System.Drawing.Point(544, 70)
        Me.DcContatti.Margin = New System.Windows.Forms.Padding(4)
        Me.DcContatti.Name = "DcContatti"
        Me.DcContatti.Size = New System.Drawing.Size(384, 21)
        Me.DcContatti.TabIndex = 68
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(470, 73)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(74, 15)
        Me.Label5.TabIndex = 69
        Me.Label5.Text = "Supplier"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid2.Location = New System.Drawing.Point(11, 133)
        Me.DataGrid2.Name = "DataGrid2"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.RowTemplate.Height = 18
        Me.DataGrid2.Size = New System.Drawing.Size(1401, 85)
        Me.DataGrid2.TabIndex = 100
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGrid1.Location = New System.Drawing.Point(11, 315)
        Me.DataGrid1.Name = "DataGrid1"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.Size = New System.Drawing.Size(1401, 225)
        Me.DataGrid1.TabIndex = 101
        '
        'DataGrid3
        '
        Me.DataGrid3.AllowUserToAddRows = False
        Me.DataGrid3.AllowUserToDeleteRows = False
        Me.DataGrid3.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGrid3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid3.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGrid3.Location = New System.Drawing.Point(10, 587)
        Me.DataGrid3.Name = "DataGrid3"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGrid3.RowTemplate.Height = 18
        Me.DataGrid3.Size = New System.Drawing.Size(1401, 100)
        Me.DataGrid3.TabIndex = 102
        Me.DataGrid3.TabStop = False
        '
        'TFatt
        '
        Me.TFatt.AcceptsReturn = True
        Me.TFatt.BackColor = System.Drawing.SystemColors.Info
        Me.TFatt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TFatt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TFatt.Location = New System.Drawing.Point(1050, 70)
        Me.TFatt.Margin = New System.Windows.Forms.Padding(4)
        Me.TFatt.MaxLength = 0
        Me.TFatt.Name = "TFatt"
        Me.TFatt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TFatt.Size = New System.Drawing.Size(94, 20)
        Me.TFatt.TabIndex = 103
        Me.TFatt.TabStop = False
        Me.TFatt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataGrid4
        '
        Me.DataGrid4.AllowUserToAddRows = False
        Me.DataGrid4.AllowUserToDeleteRows = False
        Me.DataGrid4.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGrid4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid4.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGrid4.Location = New System.Drawing.Point(11, 226)
        Me.DataGrid4.Name = "DataGrid4"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid4.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.DataGrid4.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        Me.DataGrid4.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid4.RowTemplate.Height = 18
        Me.DataGrid4.Size = New System.Drawing.Size(1401, 85)
        Me.DataGrid4.TabIndex = 105
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(8, 73)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(77, 15)
        Me.Label7.TabIndex = 108
        Me.Label7.Text = "Inv. Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataDoc
        '
        Me.DataDoc.AcceptsReturn = True
        Me.DataDoc.BackColor = System.Drawing.SystemColors.Info
        Me.DataDoc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataDoc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataDoc.Location = New System.Drawing.Point(94, 70)
        Me.DataDoc.Margin = New System.Windows.Forms.Padding(4)
        Me.DataDoc.MaxLength = 0
        Me.DataDoc.Name = "DataDoc"
        Me.DataDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataDoc.Size = New System.Drawing.Size(78, 20)
        Me.DataDoc.TabIndex = 107
        Me.DataDoc.TabStop = False
        Me.DataDoc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Option10
        '
        Me.Option10.AutoSize = True
        Me.Option10.Checked = True
        Me.Option10.ForeColor = System.Drawing.Color.Navy
        Me.Option10.Location = New System.Drawing.Point(985, 563)
        Me.Option10.Name = "Option10"
        Me.Option10.Size = New System.Drawing.Size(113, 17)
        Me.Option10.TabIndex = 115
        Me.Option10.TabStop = True
        Me.Option10.Text = "View: Digit B.Items"
        Me.Option10.UseVisualStyleBackColor = True
        '
        'Option11
        '
        Me.Option11.AutoSize = True
        Me.Option11.ForeColor = System.Drawing.Color.Navy
        Me.Option11.Location = New System.Drawing.Point(1142, 563)
        Me.Option11.Name = "Option11"
        Me.Option11.Size = New System.Drawing.Size(155, 17)
        Me.Option11.TabIndex = 116
        Me.Option11.Text = "Only B.Items Project A---->Z"
        Me.Option11.UseVisualStyleBackColor = True
        '
        'Option12
        '
        Me.Option12.AutoSize = True
        Me.Option12.ForeColor = System.Drawing.Color.Navy
        Me.Option12.Location = New System.Drawing.Point(1328, 563)
        Me.Option12.Name = "Option12"
        Me.Option12.Size = New System.Drawing.Size(76, 17)
        Me.Option12.TabIndex = 117
        Me.Option12.Text = "Clear filters"
        Me.Option12.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(1152, 76)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(85, 55)
        Me.Button2.TabIndex = 118
        Me.Button2.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(2, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1426, 713)
        Me.TabControl1.TabIndex = 119
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label33)
        Me.TabPage1.Controls.Add(Me.Label31)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label43)
        Me.TabPage1.Controls.Add(Me.RitCassa)
        Me.TabPage1.Controls.Add(Me.Label44)
        Me.TabPage1.Controls.Add(Me.RitFisc)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.Label39)
        Me.TabPage1.Controls.Add(Me.NomeFileImp)
        Me.TabPage1.Controls.Add(Me.TDettaglio)
        Me.TabPage1.Controls.Add(Me.TPiede)
        Me.TabPage1.Controls.Add(Me.Label25)
        Me.TabPage1.Controls.Add(Me.TIvaDett)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.TIvaPiede)
        Me.TabPage1.Controls.Add(Me.Label36)
        Me.TabPage1.Controls.Add(Me.TImpDett)
        Me.TabPage1.Controls.Add(Me.Label37)
        Me.TabPage1.Controls.Add(Me.TImpPiede)
        Me.TabPage1.Controls.Add(Me.Combo4)
        Me.TabPage1.Controls.Add(Me.DCSezionale)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.ConPag)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.GG1)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.DataGrid3)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.DataGrid2)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Option12)
        Me.TabPage1.Controls.Add(Me.DataDoc)
        Me.TabPage1.Controls.Add(Me.DataGrid1)
        Me.TabPage1.Controls.Add(Me.Option11)
        Me.TabPage1.Controls.Add(Me.DataGrid4)
        Me.TabPage1.Controls.Add(Me.TFatt)
        Me.TabPage1.Controls.Add(Me.Option10)
        Me.TabPage1.Controls.Add(Me.DcContatti)
        Me.TabPage1.Controls.Add(Me.CommandClose)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Command8)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.DCProgetti)
        Me.TabPage1.Controls.Add(Me.Data_report)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ComboSedeAmm)
        Me.TabPage1.Controls.Add(Me.ComboSede)
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.Data)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1418, 687)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Electronic Invoice"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(1152, 29)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(97, 15)
        Me.Label43.TabIndex = 154
        Me.Label43.Text = "Cassa  Ordine P."
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RitCassa
        '
        Me.RitCassa.AcceptsReturn = True
        Me.RitCassa.BackColor = System.Drawing.SystemColors.Info
        Me.RitCassa.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RitCassa.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RitCassa.Location = New System.Drawing.Point(1249, 26)
        Me.RitCassa.Margin = New System.Windows.Forms.Padding(4)
        Me.RitCassa.MaxLength = 0
        Me.RitCassa.Name = "RitCassa"
        Me.RitCassa.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RitCassa.Size = New System.Drawing.Size(94, 20)
        Me.RitCassa.TabIndex = 153
        Me.RitCassa.TabStop = False
        Me.RitCassa.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(1152, 9)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(97, 15)
        Me.Label44.TabIndex = 152
        Me.Label44.Text = "Withholding Tax"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RitFisc
        '
        Me.RitFisc.AcceptsReturn = True
        Me.RitFisc.BackColor = System.Drawing.SystemColors.Info
        Me.RitFisc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RitFisc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RitFisc.Location = New System.Drawing.Point(1249, 6)
        Me.RitFisc.Margin = New System.Windows.Forms.Padding(4)
        Me.RitFisc.MaxLength = 0
        Me.RitFisc.Name = "RitFisc"
        Me.RitFisc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RitFisc.Size = New System.Drawing.Size(94, 20)
        Me.RitFisc.TabIndex = 151
        Me.RitFisc.TabStop = False
        Me.RitFisc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Controls.Add(Me.DataPag)
        Me.Panel1.Controls.Add(Me.Label42)
        Me.Panel1.Controls.Add(Me.DcConto)
        Me.Panel1.Controls.Add(Me.DCBItem)
        Me.Panel1.Location = New System.Drawing.Point(10, 97)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(955, 34)
        Me.Panel1.TabIndex = 150
        '
        'DataPag
        '
        Me.DataPag.AcceptsReturn = True
        Me.DataPag.BackColor = System.Drawing.Color.AntiqueWhite
        Me.DataPag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataPag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataPag.Location = New System.Drawing.Point(116, 7)
        Me.DataPag.Margin = New System.Windows.Forms.Padding(4)
        Me.DataPag.MaxLength = 0
        Me.DataPag.Name = "DataPag"
        Me.DataPag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataPag.Size = New System.Drawing.Size(72, 20)
        Me.DataPag.TabIndex = 141
        Me.DataPag.TabStop = False
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.Color.Gainsboro
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(17, 10)
        Me.Label42.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(95, 15)
        Me.Label42.TabIndex = 140
        Me.Label42.Text = "Payment Date"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DcConto
        '
        Me.DcConto.BackColor = System.Drawing.Color.AntiqueWhite
        Me.DcConto.FormattingEnabled = True
        Me.DcConto.Location = New System.Drawing.Point(618, 7)
        Me.DcConto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcConto.Name = "DcConto"
        Me.DcConto.Size = New System.Drawing.Size(319, 21)
        Me.DcConto.TabIndex = 139
        '
        'DCBItem
        '
        Me.DCBItem.BackColor = System.Drawing.Color.AntiqueWhite
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(196, 7)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(414, 21)
        Me.DCBItem.TabIndex = 138
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(8, 7)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(85, 15)
        Me.Label39.TabIndex = 149
        Me.Label39.Text = "File Name"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NomeFileImp
        '
        Me.NomeFileImp.AcceptsReturn = True
        Me.NomeFileImp.BackColor = System.Drawing.Color.NavajoWhite
        Me.NomeFileImp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeFileImp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeFileImp.Location = New System.Drawing.Point(94, 4)
        Me.NomeFileImp.Margin = New System.Windows.Forms.Padding(4)
        Me.NomeFileImp.MaxLength = 0
        Me.NomeFileImp.Name = "NomeFileImp"
        Me.NomeFileImp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeFileImp.Size = New System.Drawing.Size(660, 20)
        Me.NomeFileImp.TabIndex = 148
        Me.NomeFileImp.TabStop = False
        '
        'TDettaglio
        '
        Me.TDettaglio.AcceptsReturn = True
        Me.TDettaglio.BackColor = System.Drawing.Color.Orange
        Me.TDettaglio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TDettaglio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TDettaglio.Location = New System.Drawing.Point(859, 48)
        Me.TDettaglio.Margin = New System.Windows.Forms.Padding(4)
        Me.TDettaglio.MaxLength = 0
        Me.TDettaglio.Name = "TDettaglio"
        Me.TDettaglio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TDettaglio.Size = New System.Drawing.Size(94, 20)
        Me.TDettaglio.TabIndex = 146
        Me.TDettaglio.TabStop = False
        Me.TDettaglio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TPiede
        '
        Me.TPiede.AcceptsReturn = True
        Me.TPiede.BackColor = System.Drawing.Color.Orange
        Me.TPiede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TPiede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TPiede.Location = New System.Drawing.Point(1050, 48)
        Me.TPiede.Margin = New System.Windows.Forms.Padding(4)
        Me.TPiede.MaxLength = 0
        Me.TPiede.Name = "TPiede"
        Me.TPiede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TPiede.Size = New System.Drawing.Size(94, 20)
        Me.TPiede.TabIndex = 144
        Me.TPiede.TabStop = False
        Me.TPiede.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(762, 29)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(97, 15)
        Me.Label25.TabIndex = 143
        Me.Label25.Text = "Vat Details"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TIvaDett
        '
        Me.TIvaDett.AcceptsReturn = True
        Me.TIvaDett.BackColor = System.Drawing.SystemColors.Info
        Me.TIvaDett.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TIvaDett.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TIvaDett.Location = New System.Drawing.Point(859, 26)
        Me.TIvaDett.Margin = New System.Windows.Forms.Padding(4)
        Me.TIvaDett.MaxLength = 0
        Me.TIvaDett.Name = "TIvaDett"
        Me.TIvaDett.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TIvaDett.Size = New System.Drawing.Size(94, 20)
        Me.TIvaDett.TabIndex = 142
        Me.TIvaDett.TabStop = False
        Me.TIvaDett.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(953, 29)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(97, 15)
        Me.Label21.TabIndex = 141
        Me.Label21.Text = "Total VAT Foot"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TIvaPiede
        '
        Me.TIvaPiede.AcceptsReturn = True
        Me.TIvaPiede.BackColor = System.Drawing.SystemColors.Info
        Me.TIvaPiede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TIvaPiede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TIvaPiede.Location = New System.Drawing.Point(1050, 26)
        Me.TIvaPiede.Margin = New System.Windows.Forms.Padding(4)
        Me.TIvaPiede.MaxLength = 0
        Me.TIvaPiede.Name = "TIvaPiede"
        Me.TIvaPiede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TIvaPiede.Size = New System.Drawing.Size(94, 20)
        Me.TIvaPiede.TabIndex = 140
        Me.TIvaPiede.TabStop = False
        Me.TIvaPiede.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(953, 9)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(97, 15)
        Me.Label36.TabIndex = 139
        Me.Label36.Text = "Toatl taxable Foot"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TImpDett
        '
        Me.TImpDett.AcceptsReturn = True
        Me.TImpDett.BackColor = System.Drawing.SystemColors.Info
        Me.TImpDett.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TImpDett.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TImpDett.Location = New System.Drawing.Point(859, 6)
        Me.TImpDett.Margin = New System.Windows.Forms.Padding(4)
        Me.TImpDett.MaxLength = 0
        Me.TImpDett.Name = "TImpDett"
        Me.TImpDett.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TImpDett.Size = New System.Drawing.Size(94, 20)
        Me.TImpDett.TabIndex = 138
        Me.TImpDett.TabStop = False
        Me.TImpDett.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(762, 9)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(97, 15)
        Me.Label37.TabIndex = 137
        Me.Label37.Text = "Total Taxabel"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TImpPiede
        '
        Me.TImpPiede.AcceptsReturn = True
        Me.TImpPiede.BackColor = System.Drawing.SystemColors.Info
        Me.TImpPiede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TImpPiede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TImpPiede.Location = New System.Drawing.Point(1050, 6)
        Me.TImpPiede.Margin = New System.Windows.Forms.Padding(4)
        Me.TImpPiede.MaxLength = 0
        Me.TImpPiede.Name = "TImpPiede"
        Me.TImpPiede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TImpPiede.Size = New System.Drawing.Size(94, 20)
        Me.TImpPiede.TabIndex = 136
        Me.TImpPiede.TabStop = False
        Me.TImpPiede.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.SystemColors.Window
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(94, 26)
        Me.Combo4.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(75, 21)
        Me.Combo4.TabIndex = 124
        '
        'DCSezionale
        '
        Me.DCSezionale.FormattingEnabled = True
        Me.DCSezionale.Location = New System.Drawing.Point(260, 26)
        Me.DCSezionale.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSezionale.Name = "DCSezionale"
        Me.DCSezionale.Size = New System.Drawing.Size(313, 21)
        Me.DCSezionale.TabIndex = 125
        Me.DCSezionale.Text = "Select"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(177, 29)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(92, 15)
        Me.Label13.TabIndex = 127
        Me.Label13.Text = "Sectional Iva"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(8, 29)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(85, 15)
        Me.Label20.TabIndex = 126
        Me.Label20.Text = "Kind of Invoice"
        '
        'ConPag
        '
        Me.ConPag.AcceptsReturn = True
        Me.ConPag.BackColor = System.Drawing.SystemColors.Info
        Me.ConPag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ConPag.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConPag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ConPag.Location = New System.Drawing.Point(657, 561)
        Me.ConPag.MaxLength = 0
        Me.ConPag.Name = "ConPag"
        Me.ConPag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ConPag.Size = New System.Drawing.Size(322, 20)
        Me.ConPag.TabIndex = 123
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(548, 564)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(89, 15)
        Me.Label12.TabIndex = 122
        Me.Label12.Text = "Payment"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GG1
        '
        Me.GG1.AcceptsReturn = True
        Me.GG1.BackColor = System.Drawing.SystemColors.Info
        Me.GG1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GG1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG1.Location = New System.Drawing.Point(484, 561)
        Me.GG1.MaxLength = 0
        Me.GG1.Name = "GG1"
        Me.GG1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG1.Size = New System.Drawing.Size(33, 20)
        Me.GG1.TabIndex = 120
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(296, 564)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(164, 15)
        Me.Label11.TabIndex = 119
        Me.Label11.Text = " Payments Expiry Date "
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Frame1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1418, 687)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Deb/Creditor"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Fax)
        Me.Frame1.Controls.Add(Me.Label38)
        Me.Frame1.Controls.Add(Me.Indirizzopostaelettronica)
        Me.Frame1.Controls.Add(Me.Label28)
        Me.Frame1.Controls.Add(Me.TelefonoUfficio)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.C_Corrente)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Cin)
        Me.Frame1.Controls.Add(Me.Cab)
        Me.Frame1.Controls.Add(Me.Abi)
        Me.Frame1.Controls.Add(Me.Label30)
        Me.Frame1.Controls.Add(Me.Label29)
        Me.Frame1.Controls.Add(Me.Label27)
        Me.Frame1.Controls.Add(Me.GG)
        Me.Frame1.Controls.Add(Me.Label10)
        Me.Frame1.Controls.Add(Me.Command9)
        Me.Frame1.Controls.Add(Me.Badge)
        Me.Frame1.Controls.Add(Me.Intestatario)
        Me.Frame1.Controls.Add(Me.IBAN)
        Me.Frame1.Controls.Add(Me.p_iva)
        Me.Frame1.Controls.Add(Me.Codice_fiscale)
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.statooprovincia)
        Me.Frame1.Controls.Add(Me.DataCombo1)
        Me.Frame1.Controls.Add(Me.Cap)
        Me.Frame1.Controls.Add(Me.Indirizzo)
        Me.Frame1.Controls.Add(Me.Nomesocietà)
        Me.Frame1.Controls.Add(Me.DataSede)
        Me.Frame1.Controls.Add(Me.DataPagamto)
        Me.Frame1.Controls.Add(Me.DataTipoAnagr)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.Label34)
        Me.Frame1.Controls.Add(Me.Label32)
        Me.Frame1.Controls.Add(Me.Label26)
        Me.Frame1.Controls.Add(Me.Label14)
        Me.Frame1.Controls.Add(Me.Label24)
        Me.Frame1.Controls.Add(Me.Label23)
        Me.Frame1.Controls.Add(Me.Label15)
        Me.Frame1.Controls.Add(Me.Label16)
        Me.Frame1.Controls.Add(Me.Label17)
        Me.Frame1.Controls.Add(Me.Label18)
        Me.Frame1.Controls.Add(Me.Label19)
        Me.Frame1.Controls.Add(Me.Label40)
        Me.Frame1.Controls.Add(Me.Label41)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(305, 193)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(808, 283)
        Me.Frame1.TabIndex = 73
        Me.Frame1.TabStop = False
        '
        'Fax
        '
        Me.Fax.AcceptsReturn = True
        Me.Fax.BackColor = System.Drawing.SystemColors.Info
        Me.Fax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Fax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fax.Location = New System.Drawing.Point(102, 101)
        Me.Fax.MaxLength = 0
        Me.Fax.Name = "Fax"
        Me.Fax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fax.Size = New System.Drawing.Size(302, 20)
        Me.Fax.TabIndex = 89
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(9, 104)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(73, 15)
        Me.Label38.TabIndex = 90
        Me.Label38.Text = "Fax"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Indirizzopostaelettronica
        '
        Me.Indirizzopostaelettronica.AcceptsReturn = True
        Me.Indirizzopostaelettronica.BackColor = System.Drawing.SystemColors.Info
        Me.Indirizzopostaelettronica.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzopostaelettronica.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzopostaelettronica.Location = New System.Drawing.Point(503, 81)
        Me.Indirizzopostaelettronica.MaxLength = 0
        Me.Indirizzopostaelettronica.Name = "Indirizzopostaelettronica"
        Me.Indirizzopostaelettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzopostaelettronica.Size = New System.Drawing.Size(295, 20)
        Me.Indirizzopostaelettronica.TabIndex = 74
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(167, 229)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(49, 15)
        Me.Label28.TabIndex = 88
        Me.Label28.Text = "Cab"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TelefonoUfficio
        '
        Me.TelefonoUfficio.AcceptsReturn = True
        Me.TelefonoUfficio.BackColor = System.Drawing.SystemColors.Info
        Me.TelefonoUfficio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TelefonoUfficio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TelefonoUfficio.Location = New System.Drawing.Point(102, 81)
        Me.TelefonoUfficio.MaxLength = 0
        Me.TelefonoUfficio.Name = "TelefonoUfficio"
        Me.TelefonoUfficio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TelefonoUfficio.Size = New System.Drawing.Size(302, 20)
        Me.TelefonoUfficio.TabIndex = 73
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(402, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(95, 15)
        Me.Label8.TabIndex = 76
        Me.Label8.Text = "E-Mail"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C_Corrente
        '
        Me.C_Corrente.AcceptsReturn = True
        Me.C_Corrente.BackColor = System.Drawing.SystemColors.Info
        Me.C_Corrente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_Corrente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_Corrente.Location = New System.Drawing.Point(420, 226)
        Me.C_Corrente.MaxLength = 20
        Me.C_Corrente.Name = "C_Corrente"
        Me.C_Corrente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_Corrente.Size = New System.Drawing.Size(177, 20)
        Me.C_Corrente.TabIndex = 84
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(9, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(73, 15)
        Me.Label9.TabIndex = 75
        Me.Label9.Text = "Phone"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cin
        '
        Me.Cin.AcceptsReturn = True
        Me.Cin.BackColor = System.Drawing.SystemColors.Info
        Me.Cin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cin.Location = New System.Drawing.Point(314, 226)
        Me.Cin.MaxLength = 1
        Me.Cin.Name = "Cin"
        Me.Cin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cin.Size = New System.Drawing.Size(25, 20)
        Me.Cin.TabIndex = 83
        '
        'Cab
        '
        Me.Cab.AcceptsReturn = True
        Me.Cab.BackColor = System.Drawing.SystemColors.Info
        Me.Cab.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cab.Location = New System.Drawing.Point(216, 226)
        Me.Cab.MaxLength = 5
        Me.Cab.Name = "Cab"
        Me.Cab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cab.Size = New System.Drawing.Size(65, 20)
        Me.Cab.TabIndex = 82
        '
        'Abi
        '
        Me.Abi.AcceptsReturn = True
        Me.Abi.BackColor = System.Drawing.SystemColors.Info
        Me.Abi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Abi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Abi.Location = New System.Drawing.Point(102, 226)
        Me.Abi.MaxLength = 5
        Me.Abi.Name = "Abi"
        Me.Abi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Abi.Size = New System.Drawing.Size(65, 20)
        Me.Abi.TabIndex = 81
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(339, 229)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(81, 15)
        Me.Label30.TabIndex = 87
        Me.Label30.Text = "Account Nr."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(281, 229)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(33, 15)
        Me.Label29.TabIndex = 86
        Me.Label29.Text = "CIN"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(69, 229)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(33, 15)
        Me.Label27.TabIndex = 85
        Me.Label27.Text = "Bank Code"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GG
        '
        Me.GG.AcceptsReturn = True
        Me.GG.BackColor = System.Drawing.SystemColors.Info
        Me.GG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GG.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GG.Location = New System.Drawing.Point(288, 123)
        Me.GG.MaxLength = 0
        Me.GG.Name = "GG"
        Me.GG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GG.Size = New System.Drawing.Size(33, 20)
        Me.GG.TabIndex = 80
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(100, 126)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(164, 15)
        Me.Label10.TabIndex = 79
        Me.Label10.Text = "Expiry Date Payments"
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.Location = New System.Drawing.Point(708, 226)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(91, 52)
        Me.Command9.TabIndex = 73
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Badge
        '
        Me.Badge.AcceptsReturn = True
        Me.Badge.BackColor = System.Drawing.SystemColors.Info
        Me.Badge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Badge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Badge.Location = New System.Drawing.Point(486, 146)
        Me.Badge.MaxLength = 20
        Me.Badge.Name = "Badge"
        Me.Badge.ReadOnly = True
        Me.Badge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Badge.Size = New System.Drawing.Size(313, 20)
        Me.Badge.TabIndex = 12
        Me.Badge.TabStop = False
        '
        'Intestatario
        '
        Me.Intestatario.AcceptsReturn = True
        Me.Intestatario.BackColor = System.Drawing.SystemColors.Info
        Me.Intestatario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Intestatario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Intestatario.Location = New System.Drawing.Point(486, 191)
        Me.Intestatario.MaxLength = 50
        Me.Intestatario.Name = "Intestatario"
        Me.Intestatario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Intestatario.Size = New System.Drawing.Size(313, 20)
        Me.Intestatario.TabIndex = 23
        '
        'IBAN
        '
        Me.IBAN.AcceptsReturn = True
        Me.IBAN.BackColor = System.Drawing.SystemColors.Info
        Me.IBAN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IBAN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IBAN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IBAN.Location = New System.Drawing.Point(102, 191)
        Me.IBAN.MaxLength = 27
        Me.IBAN.Name = "IBAN"
        Me.IBAN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IBAN.Size = New System.Drawing.Size(260, 20)
        Me.IBAN.TabIndex = 21
        '
        'p_iva
        '
        Me.p_iva.AcceptsReturn = True
        Me.p_iva.BackColor = System.Drawing.SystemColors.Info
        Me.p_iva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.p_iva.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.p_iva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.p_iva.Location = New System.Drawing.Point(486, 169)
        Me.p_iva.MaxLength = 13
        Me.p_iva.Name = "p_iva"
        Me.p_iva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.p_iva.Size = New System.Drawing.Size(313, 20)
        Me.p_iva.TabIndex = 14
        '
        'Codice_fiscale
        '
        Me.Codice_fiscale.AcceptsReturn = True
        Me.Codice_fiscale.BackColor = System.Drawing.SystemColors.Info
        Me.Codice_fiscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Codice_fiscale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Codice_fiscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Codice_fiscale.Location = New System.Drawing.Point(102, 169)
        Me.Codice_fiscale.MaxLength = 16
        Me.Codice_fiscale.Name = "Codice_fiscale"
        Me.Codice_fiscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Codice_fiscale.Size = New System.Drawing.Size(260, 20)
        Me.Codice_fiscale.TabIndex = 13
        '
        'DataCombo2
        '
        Me.DataCombo2.BackColor = System.Drawing.SystemColors.Info
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(644, 60)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(155, 21)
        Me.DataCombo2.TabIndex = 6
        '
        'statooprovincia
        '
        Me.statooprovincia.AcceptsReturn = True
        Me.statooprovincia.BackColor = System.Drawing.SystemColors.Info
        Me.statooprovincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.statooprovincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.statooprovincia.Location = New System.Drawing.Point(553, 60)
        Me.statooprovincia.MaxLength = 0
        Me.statooprovincia.Name = "statooprovincia"
        Me.statooprovincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.statooprovincia.Size = New System.Drawing.Size(33, 20)
        Me.statooprovincia.TabIndex = 5
        '
        'DataCombo1
        '
        Me.DataCombo1.BackColor = System.Drawing.SystemColors.Info
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(234, 60)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(273, 21)
        Me.DataCombo1.TabIndex = 3
        '
        'Cap
        '
        Me.Cap.AcceptsReturn = True
        Me.Cap.BackColor = System.Drawing.SystemColors.Info
        Me.Cap.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cap.Location = New System.Drawing.Point(102, 60)
        Me.Cap.MaxLength = 5
        Me.Cap.Name = "Cap"
        Me.Cap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cap.Size = New System.Drawing.Size(87, 20)
        Me.Cap.TabIndex = 4
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.SystemColors.Info
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(102, 38)
        Me.Indirizzo.MaxLength = 0
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzo.Size = New System.Drawing.Size(405, 20)
        Me.Indirizzo.TabIndex = 2
        '
        'Nomesocietà
        '
        Me.Nomesocietà.AcceptsReturn = True
        Me.Nomesocietà.BackColor = System.Drawing.SystemColors.Info
        Me.Nomesocietà.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nomesocietà.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nomesocietà.Location = New System.Drawing.Point(102, 16)
        Me.Nomesocietà.MaxLength = 60
        Me.Nomesocietà.Name = "Nomesocietà"
        Me.Nomesocietà.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nomesocietà.Size = New System.Drawing.Size(405, 20)
        Me.Nomesocietà.TabIndex = 0
        '
        'DataSede
        '
        Me.DataSede.BackColor = System.Drawing.SystemColors.Info
        Me.DataSede.FormattingEnabled = True
        Me.DataSede.Location = New System.Drawing.Point(566, 16)
        Me.DataSede.Name = "DataSede"
        Me.DataSede.Size = New System.Drawing.Size(233, 21)
        Me.DataSede.TabIndex = 1
        '
        'DataPagamto
        '
        Me.DataPagamto.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataPagamto.FormattingEnabled = True
        Me.DataPagamto.Location = New System.Drawing.Point(486, 123)
        Me.DataPagamto.Name = "DataPagamto"
        Me.DataPagamto.Size = New System.Drawing.Size(313, 21)
        Me.DataPagamto.TabIndex = 10
        '
        'DataTipoAnagr
        '
        Me.DataTipoAnagr.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataTipoAnagr.FormattingEnabled = True
        Me.DataTipoAnagr.Location = New System.Drawing.Point(102, 146)
        Me.DataTipoAnagr.Name = "DataTipoAnagr"
        Me.DataTipoAnagr.Size = New System.Drawing.Size(260, 21)
        Me.DataTipoAnagr.TabIndex = 11
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(10, 149)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(89, 15)
        Me.Label35.TabIndex = 78
        Me.Label35.Text = "Kind"
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(368, 149)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(111, 15)
        Me.Label34.TabIndex = 69
        Me.Label34.Text = "BADGE"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(368, 194)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(111, 15)
        Me.Label32.TabIndex = 67
        Me.Label32.Text = "Nominee C/C"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(10, 194)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(81, 15)
        Me.Label26.TabIndex = 61
        Me.Label26.Text = "IBAN"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(368, 126)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(112, 15)
        Me.Label14.TabIndex = 55
        Me.Label14.Text = "Terms of Payment"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(368, 172)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(111, 15)
        Me.Label24.TabIndex = 53
        Me.Label24.Text = "VAT Number"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(10, 172)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(89, 15)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = "TIN Number"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(513, 19)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(52, 15)
        Me.Label15.TabIndex = 51
        Me.Label15.Text = "Branch"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(597, 63)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(41, 15)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = "Country"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(513, 63)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(46, 15)
        Me.Label17.TabIndex = 39
        Me.Label17.Text = "Distr"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(195, 63)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(41, 15)
        Me.Label18.TabIndex = 38
        Me.Label18.Text = "Town"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(9, 63)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(57, 15)
        Me.Label19.TabIndex = 37
        Me.Label19.Text = "Modify Positions"
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(9, 41)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(73, 15)
        Me.Label40.TabIndex = 36
        Me.Label40.Text = "Address"
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(9, 19)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(105, 15)
        Me.Label41.TabIndex = 35
        Me.Label41.Text = "Company Name"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.Command2)
        Me.TabPage4.Controls.Add(Me.DataGrid6)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1418, 687)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Distribute Expenses on projects"
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(1180, 314)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(123, 61)
        Me.Command2.TabIndex = 13
        Me.Command2.TabStop = False
        Me.Command2.Text = "Expenditures diversion"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'DataGrid6
        '
        Me.DataGrid6.AllowUserToAddRows = False
        Me.DataGrid6.AllowUserToDeleteRows = False
        Me.DataGrid6.AllowUserToOrderColumns = True
        Me.DataGrid6.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid6.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid6.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid6.DefaultCellStyle = DataGridViewCellStyle14
        Me.DataGrid6.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid6.Location = New System.Drawing.Point(115, 208)
        Me.DataGrid6.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid6.Name = "DataGrid6"
        Me.DataGrid6.ReadOnly = True
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid6.RowHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.DataGrid6.RowHeadersWidth = 20
        Me.DataGrid6.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid6.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid6.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid6.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid6.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid6.RowTemplate.Height = 18
        Me.DataGrid6.RowTemplate.ReadOnly = True
        Me.DataGrid6.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid6.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid6.ShowCellErrors = False
        Me.DataGrid6.ShowEditingIcon = False
        Me.DataGrid6.ShowRowErrors = False
        Me.DataGrid6.Size = New System.Drawing.Size(1057, 270)
        Me.DataGrid6.StandardTab = True
        Me.DataGrid6.TabIndex = 14
        Me.DataGrid6.TabStop = False
        Me.DataGrid6.VirtualMode = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.DataGrid5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1418, 687)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "XML"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'DataGrid5
        '
        Me.DataGrid5.AllowUserToAddRows = False
        Me.DataGrid5.AllowUserToDeleteRows = False
        Me.DataGrid5.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.DataGrid5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid5.DefaultCellStyle = DataGridViewCellStyle17
        Me.DataGrid5.Location = New System.Drawing.Point(9, 12)
        Me.DataGrid5.Name = "DataGrid5"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid5.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.DataGrid5.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        Me.DataGrid5.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid5.RowTemplate.Height = 18
        Me.DataGrid5.Size = New System.Drawing.Size(1401, 644)
        Me.DataGrid5.TabIndex = 107
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(762, 51)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(94, 15)
        Me.Label33.TabIndex = 157
        Me.Label33.Text = "Total invoice Det."
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(950, 51)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(97, 15)
        Me.Label31.TabIndex = 156
        Me.Label31.Text = "Total invoice"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(950, 73)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 15)
        Me.Label4.TabIndex = 155
        Me.Label4.Text = "Global Amount"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImportaFEIVA_ACQ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1431, 722)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ImportaFEIVA_ACQ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Electronic Invoice - Purchase"
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.DataGrid6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.DataGrid5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
