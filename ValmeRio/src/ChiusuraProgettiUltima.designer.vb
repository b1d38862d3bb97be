Partial Class ChiusuraProgettiUltima
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraProgettiUltima))
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Budget = New System.Data.DataTable()
        Me.Elenco_3 = New System.Data.DataTable()
        Me.Elenco_2 = New System.Data.DataTable()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.DCInterim = New System.Windows.Forms.ComboBox()
        Me.DCProgettoL = New System.Windows.Forms.ComboBox()
        Me.DCBitemOng = New System.Windows.Forms.ComboBox()
        Me.DCBItemD = New System.Windows.Forms.ComboBox()
        Me.DCBItemPL = New System.Windows.Forms.ComboBox()
        Me.DataComboD = New System.Windows.Forms.ComboBox()
        Me.DataComboPl = New System.Windows.Forms.ComboBox()
        Me.DataGrid5 = New System.Windows.Forms.DataGridView()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.TotaledaReg = New System.Windows.Forms.TextBox()
        Me.QuotaTerzi = New System.Windows.Forms.TextBox()
        Me.QuotaOng = New System.Windows.Forms.TextBox()
        Me.QuotaDonor = New System.Windows.Forms.TextBox()
        Me.DataChiusura = New System.Windows.Forms.TextBox()
        Me.DataRegistrazione = New System.Windows.Forms.TextBox()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.QuotaPl = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DCBItemT = New System.Windows.Forms.ComboBox()
        Me.DataComboT = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CreditoTotale = New System.Windows.Forms.TextBox()
        Me.DcBitemAF = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.QuotaAltriF = New System.Windows.Forms.TextBox()
        CType(Me.Budget, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-122, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1277, 28)
        Me.Label21.TabIndex = 14
        Me.Label21.Text = "Interim Closure Project"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(1, 204)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(135, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Record Date"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(794, 486)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(113, 17)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Total"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(12, 406)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(113, 17)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Other Partners Rate"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(12, 431)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(113, 17)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Rate - NGO"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(12, 357)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(113, 17)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Donor contribution"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(5, 39)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(121, 17)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "Project"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(1, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(135, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Period Closing Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(649, 325)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(51, 22)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Name"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(143, 333)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(172, 17)
        Me.Label25.TabIndex = 60
        Me.Label25.Text = "View: Digit B.Items"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(343, 333)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(82, 17)
        Me.Label24.TabIndex = 61
        Me.Label24.Text = "A---->Z"
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(5, 77)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(135, 19)
        Me.Label26.TabIndex = 62
        Me.Label26.Text = "Interim"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DCInterim
        '
        Me.DCInterim.FormattingEnabled = True
        Me.DCInterim.Location = New System.Drawing.Point(28, 99)
        Me.DCInterim.Name = "DCInterim"
        Me.DCInterim.Size = New System.Drawing.Size(97, 21)
        Me.DCInterim.TabIndex = 1
        '
        'DCProgettoL
        '
        Me.DCProgettoL.FormattingEnabled = True
        Me.DCProgettoL.Location = New System.Drawing.Point(133, 35)
        Me.DCProgettoL.Name = "DCProgettoL"
        Me.DCProgettoL.Size = New System.Drawing.Size(377, 21)
        Me.DCProgettoL.TabIndex = 0
        '
        'DCBitemOng
        '
        Me.DCBitemOng.FormattingEnabled = True
        Me.DCBitemOng.Location = New System.Drawing.Point(146, 427)
        Me.DCBitemOng.Name = "DCBitemOng"
        Me.DCBitemOng.Size = New System.Drawing.Size(501, 21)
        Me.DCBitemOng.TabIndex = 13
        '
        'DCBItemD
        '
        Me.DCBItemD.FormattingEnabled = True
        Me.DCBItemD.Location = New System.Drawing.Point(146, 353)
        Me.DCBItemD.Name = "DCBItemD"
        Me.DCBItemD.Size = New System.Drawing.Size(501, 21)
        Me.DCBItemD.TabIndex = 4
        '
        'DCBItemPL
        '
        Me.DCBItemPL.FormattingEnabled = True
        Me.DCBItemPL.Location = New System.Drawing.Point(146, 379)
        Me.DCBItemPL.Name = "DCBItemPL"
        Me.DCBItemPL.Size = New System.Drawing.Size(501, 21)
        Me.DCBItemPL.TabIndex = 7
        '
        'DataComboD
        '
        Me.DataComboD.FormattingEnabled = True
        Me.DataComboD.Location = New System.Drawing.Point(652, 350)
        Me.DataComboD.Name = "DataComboD"
        Me.DataComboD.Size = New System.Drawing.Size(264, 21)
        Me.DataComboD.TabIndex = 5
        '
        'DataComboPl
        '
        Me.DataComboPl.FormattingEnabled = True
        Me.DataComboPl.Location = New System.Drawing.Point(652, 376)
        Me.DataComboPl.Name = "DataComboPl"
        Me.DataComboPl.Size = New System.Drawing.Size(264, 21)
        Me.DataComboPl.TabIndex = 8
        '
        'DataGrid5
        '
        Me.DataGrid5.AllowUserToAddRows = False
        Me.DataGrid5.AllowUserToDeleteRows = False
        Me.DataGrid5.AllowUserToOrderColumns = True
        Me.DataGrid5.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid5.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid5.DefaultCellStyle = DataGridViewCellStyle20
        Me.DataGrid5.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid5.Location = New System.Drawing.Point(146, 66)
        Me.DataGrid5.Name = "DataGrid5"
        Me.DataGrid5.ReadOnly = True
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid5.RowHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.DataGrid5.RowHeadersWidth = 20
        Me.DataGrid5.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid5.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid5.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid5.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid5.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid5.RowTemplate.Height = 16
        Me.DataGrid5.RowTemplate.ReadOnly = True
        Me.DataGrid5.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid5.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid5.ShowCellErrors = False
        Me.DataGrid5.ShowEditingIcon = False
        Me.DataGrid5.ShowRowErrors = False
        Me.DataGrid5.Size = New System.Drawing.Size(883, 254)
        Me.DataGrid5.StandardTab = True
        Me.DataGrid5.TabIndex = 24
        Me.DataGrid5.TabStop = False
        Me.DataGrid5.VirtualMode = True
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(928, 511)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(101, 65)
        Me.Command2.TabIndex = 18
        Me.Command2.TabStop = False
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Enabled = False
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(821, 511)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(101, 65)
        Me.Command1.TabIndex = 17
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'TotaledaReg
        '
        Me.TotaledaReg.AcceptsReturn = True
        Me.TotaledaReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaledaReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaledaReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaledaReg.Location = New System.Drawing.Point(927, 483)
        Me.TotaledaReg.MaxLength = 0
        Me.TotaledaReg.Name = "TotaledaReg"
        Me.TotaledaReg.ReadOnly = True
        Me.TotaledaReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaledaReg.Size = New System.Drawing.Size(102, 20)
        Me.TotaledaReg.TabIndex = 26
        Me.TotaledaReg.TabStop = False
        Me.TotaledaReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaTerzi
        '
        Me.QuotaTerzi.AcceptsReturn = True
        Me.QuotaTerzi.BackColor = System.Drawing.Color.White
        Me.QuotaTerzi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaTerzi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaTerzi.Location = New System.Drawing.Point(927, 400)
        Me.QuotaTerzi.MaxLength = 0
        Me.QuotaTerzi.Name = "QuotaTerzi"
        Me.QuotaTerzi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaTerzi.Size = New System.Drawing.Size(102, 20)
        Me.QuotaTerzi.TabIndex = 12
        Me.QuotaTerzi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaOng
        '
        Me.QuotaOng.AcceptsReturn = True
        Me.QuotaOng.BackColor = System.Drawing.Color.White
        Me.QuotaOng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaOng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaOng.Location = New System.Drawing.Point(927, 425)
        Me.QuotaOng.MaxLength = 0
        Me.QuotaOng.Name = "QuotaOng"
        Me.QuotaOng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaOng.Size = New System.Drawing.Size(102, 20)
        Me.QuotaOng.TabIndex = 14
        Me.QuotaOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaDonor
        '
        Me.QuotaDonor.AcceptsReturn = True
        Me.QuotaDonor.BackColor = System.Drawing.Color.White
        Me.QuotaDonor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaDonor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaDonor.Location = New System.Drawing.Point(927, 351)
        Me.QuotaDonor.MaxLength = 0
        Me.QuotaDonor.Name = "QuotaDonor"
        Me.QuotaDonor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaDonor.Size = New System.Drawing.Size(102, 20)
        Me.QuotaDonor.TabIndex = 6
        Me.QuotaDonor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataChiusura
        '
        Me.DataChiusura.AcceptsReturn = True
        Me.DataChiusura.BackColor = System.Drawing.Color.White
        Me.DataChiusura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataChiusura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataChiusura.Location = New System.Drawing.Point(28, 158)
        Me.DataChiusura.MaxLength = 0
        Me.DataChiusura.Name = "DataChiusura"
        Me.DataChiusura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataChiusura.Size = New System.Drawing.Size(81, 20)
        Me.DataChiusura.TabIndex = 2
        Me.DataChiusura.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataRegistrazione
        '
        Me.DataRegistrazione.AcceptsReturn = True
        Me.DataRegistrazione.BackColor = System.Drawing.Color.White
        Me.DataRegistrazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataRegistrazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataRegistrazione.Location = New System.Drawing.Point(28, 223)
        Me.DataRegistrazione.MaxLength = 0
        Me.DataRegistrazione.Name = "DataRegistrazione"
        Me.DataRegistrazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataRegistrazione.Size = New System.Drawing.Size(81, 20)
        Me.DataRegistrazione.TabIndex = 3
        Me.DataRegistrazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Checked = True
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(431, 333)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(17, 17)
        Me.Option11.TabIndex = 58
        Me.Option11.TabStop = True
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(320, 333)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(17, 17)
        Me.Option10.TabIndex = 59
        Me.Option10.TabStop = True
        Me.Option10.UseVisualStyleBackColor = False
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
        Me.ComboLingua.TabIndex = 57
        Me.ComboLingua.Text = "IT"
        '
        'QuotaPl
        '
        Me.QuotaPl.AcceptsReturn = True
        Me.QuotaPl.BackColor = System.Drawing.Color.White
        Me.QuotaPl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaPl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaPl.Location = New System.Drawing.Point(927, 377)
        Me.QuotaPl.MaxLength = 0
        Me.QuotaPl.Name = "QuotaPl"
        Me.QuotaPl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaPl.Size = New System.Drawing.Size(102, 20)
        Me.QuotaPl.TabIndex = 9
        Me.QuotaPl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(12, 383)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "Quote Local Partner"
        '
        'DCBItemT
        '
        Me.DCBItemT.FormattingEnabled = True
        Me.DCBItemT.Location = New System.Drawing.Point(146, 402)
        Me.DCBItemT.Name = "DCBItemT"
        Me.DCBItemT.Size = New System.Drawing.Size(501, 21)
        Me.DCBItemT.TabIndex = 10
        '
        'DataComboT
        '
        Me.DataComboT.FormattingEnabled = True
        Me.DataComboT.Location = New System.Drawing.Point(652, 399)
        Me.DataComboT.Name = "DataComboT"
        Me.DataComboT.Size = New System.Drawing.Size(264, 21)
        Me.DataComboT.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(794, 329)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(113, 17)
        Me.Label5.TabIndex = 69
        Me.Label5.Text = "Project Receivable"
        '
        'CreditoTotale
        '
        Me.CreditoTotale.AcceptsReturn = True
        Me.CreditoTotale.BackColor = System.Drawing.Color.White
        Me.CreditoTotale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CreditoTotale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CreditoTotale.Location = New System.Drawing.Point(927, 326)
        Me.CreditoTotale.MaxLength = 0
        Me.CreditoTotale.Name = "CreditoTotale"
        Me.CreditoTotale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CreditoTotale.Size = New System.Drawing.Size(102, 20)
        Me.CreditoTotale.TabIndex = 68
        Me.CreditoTotale.TabStop = False
        Me.CreditoTotale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DcBitemAF
        '
        Me.DcBitemAF.FormattingEnabled = True
        Me.DcBitemAF.Location = New System.Drawing.Point(146, 455)
        Me.DcBitemAF.Name = "DcBitemAF"
        Me.DcBitemAF.Size = New System.Drawing.Size(501, 21)
        Me.DcBitemAF.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(12, 459)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(136, 17)
        Me.Label3.TabIndex = 71
        Me.Label3.Text = "Other NGO Reserves"
        '
        'QuotaAltriF
        '
        Me.QuotaAltriF.AcceptsReturn = True
        Me.QuotaAltriF.BackColor = System.Drawing.Color.White
        Me.QuotaAltriF.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaAltriF.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaAltriF.Location = New System.Drawing.Point(927, 451)
        Me.QuotaAltriF.MaxLength = 0
        Me.QuotaAltriF.Name = "QuotaAltriF"
        Me.QuotaAltriF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaAltriF.Size = New System.Drawing.Size(102, 20)
        Me.QuotaAltriF.TabIndex = 16
        Me.QuotaAltriF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ChiusuraProgettiUltima
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1032, 580)
        Me.Controls.Add(Me.DataRegistrazione)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DataChiusura)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DCInterim)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.QuotaAltriF)
        Me.Controls.Add(Me.DcBitemAF)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CreditoTotale)
        Me.Controls.Add(Me.DataComboT)
        Me.Controls.Add(Me.DCBItemT)
        Me.Controls.Add(Me.QuotaPl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.QuotaDonor)
        Me.Controls.Add(Me.QuotaOng)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.QuotaTerzi)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TotaledaReg)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.DataGrid5)
        Me.Controls.Add(Me.DataComboPl)
        Me.Controls.Add(Me.DataComboD)
        Me.Controls.Add(Me.DCBItemPL)
        Me.Controls.Add(Me.DCBItemD)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.DCBitemOng)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.DCProgettoL)
        Me.Controls.Add(Me.Label10)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(85, 23)
        Me.MaximizeBox = False
        Me.Name = "ChiusuraProgettiUltima"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Budget, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
