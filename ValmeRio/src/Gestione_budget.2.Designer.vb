Partial Class Gestione_budget
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_budget))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RateOfExchange = New System.Windows.Forms.TextBox
        Me.BudgetApproved = New System.Windows.Forms.TextBox
        Me.s_budgetapprovedValuta = New System.Windows.Forms.TextBox
        Me.s_budgetapproved = New System.Windows.Forms.TextBox
        Me.RealRate = New System.Windows.Forms.TextBox
        Me.QuotaDonor = New System.Windows.Forms.TextBox
        Me.QuoteTotali = New System.Windows.Forms.TextBox
        Me.QPLocale = New System.Windows.Forms.TextBox
        Me.QOng = New System.Windows.Forms.TextBox
        Me.QuotaAltri = New System.Windows.Forms.TextBox
        Me.QuotaOng = New System.Windows.Forms.TextBox
        Me.QuotaTerzi = New System.Windows.Forms.TextBox
        Me.Combo4 = New System.Windows.Forms.ComboBox
        Me.Budget_2_5 = New System.Windows.Forms.TextBox
        Me.Budget_1_1 = New System.Windows.Forms.TextBox
        Me.Budget_2_1 = New System.Windows.Forms.TextBox
        Me.Budget_1_2 = New System.Windows.Forms.TextBox
        Me.Budget_2_2 = New System.Windows.Forms.TextBox
        Me.Budget_1_3 = New System.Windows.Forms.TextBox
        Me.Budget_2_3 = New System.Windows.Forms.TextBox
        Me.Budget_1_4 = New System.Windows.Forms.TextBox
        Me.Budget_2_4 = New System.Windows.Forms.TextBox
        Me.Budget_1_5 = New System.Windows.Forms.TextBox
        Me.Budget_1_6 = New System.Windows.Forms.TextBox
        Me.Budget_2_6 = New System.Windows.Forms.TextBox
        Me.QuotaForfait = New System.Windows.Forms.TextBox
        Me.Command3 = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.PercPart = New System.Windows.Forms.TextBox
        Me.PercOng = New System.Windows.Forms.TextBox
        Me.PercAltri = New System.Windows.Forms.TextBox
        Me.TotaleAltri = New System.Windows.Forms.TextBox
        Me.TotaleOcontribution = New System.Windows.Forms.TextBox
        Me.TotalePcontribution = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Bilancio = New System.Windows.Forms.TextBox
        Me.Text85 = New System.Windows.Forms.TextBox
        Me.Testo39 = New System.Windows.Forms.TextBox
        Me.Text83 = New System.Windows.Forms.TextBox
        Me.SaldoBudget = New System.Windows.Forms.TextBox
        Me.Command2 = New System.Windows.Forms.Button
        Me.valute = New System.Windows.Forms.TextBox
        Me.Nomeconto = New System.Windows.Forms.TextBox
        Me.revisione = New System.Windows.Forms.TextBox
        Me.Id = New System.Windows.Forms.TextBox
        Me.Contoreport = New System.Windows.Forms.TextBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.DataGrid1 = New System.Windows.Forms.DataGridView
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TTTLabel = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Etichetta14 = New System.Windows.Forms.Label
        Me.Nove = New System.Windows.Forms.Label
        Me.Otto = New System.Windows.Forms.Label
        Me.Quattro = New System.Windows.Forms.Label
        Me.Cinque = New System.Windows.Forms.Label
        Me.Sei = New System.Windows.Forms.Label
        Me.Sette = New System.Windows.Forms.Label
        Me.Undici = New System.Windows.Forms.Label
        Me.Dodici = New System.Windows.Forms.Label
        Me.Dieci = New System.Windows.Forms.Label
        Me.Tre = New System.Windows.Forms.Label
        Me.Due = New System.Windows.Forms.Label
        Me.Uno = New System.Windows.Forms.Label
        Me.CLabel = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.t_spese = New System.Windows.Forms.Label
        Me.t_spese_e = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Testo27 = New System.Windows.Forms.Label
        Me.DataGrid2 = New System.Windows.Forms.DataGridView
        Me.Button21 = New System.Windows.Forms.Button
        Me.Frame2.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RateOfExchange
        '
        Me.RateOfExchange.AcceptsReturn = True
        Me.RateOfExchange.BackColor = System.Drawing.SystemColors.Window
        Me.RateOfExchange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RateOfExchange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RateOfExchange.Location = New System.Drawing.Point(255, 39)
        Me.RateOfExchange.MaxLength = 0
        Me.RateOfExchange.Name = "RateOfExchange"
        Me.RateOfExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RateOfExchange.Size = New System.Drawing.Size(89, 20)
        Me.RateOfExchange.TabIndex = 22
        Me.RateOfExchange.TabStop = False
        Me.RateOfExchange.Text = "1,0000"
        Me.RateOfExchange.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.RateOfExchange, "<F3> per aggiornare")
        '
        'BudgetApproved
        '
        Me.BudgetApproved.AcceptsReturn = True
        Me.BudgetApproved.BackColor = System.Drawing.SystemColors.Window
        Me.BudgetApproved.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetApproved.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetApproved.Location = New System.Drawing.Point(72, 100)
        Me.BudgetApproved.MaxLength = 0
        Me.BudgetApproved.Name = "BudgetApproved"
        Me.BudgetApproved.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetApproved.Size = New System.Drawing.Size(73, 20)
        Me.BudgetApproved.TabIndex = 2
        Me.BudgetApproved.TabStop = False
        Me.BudgetApproved.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.BudgetApproved, "F3 per applicare il tasso di cambio")
        '
        's_budgetapprovedValuta
        '
        Me.s_budgetapprovedValuta.AcceptsReturn = True
        Me.s_budgetapprovedValuta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budgetapprovedValuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetapprovedValuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetapprovedValuta.Location = New System.Drawing.Point(383, 671)
        Me.s_budgetapprovedValuta.MaxLength = 0
        Me.s_budgetapprovedValuta.Name = "s_budgetapprovedValuta"
        Me.s_budgetapprovedValuta.ReadOnly = True
        Me.s_budgetapprovedValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetapprovedValuta.Size = New System.Drawing.Size(83, 20)
        Me.s_budgetapprovedValuta.TabIndex = 98
        Me.s_budgetapprovedValuta.TabStop = False
        Me.s_budgetapprovedValuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_budgetapproved
        '
        Me.s_budgetapproved.AcceptsReturn = True
        Me.s_budgetapproved.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budgetapproved.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetapproved.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetapproved.Location = New System.Drawing.Point(300, 671)
        Me.s_budgetapproved.MaxLength = 0
        Me.s_budgetapproved.Name = "s_budgetapproved"
        Me.s_budgetapproved.ReadOnly = True
        Me.s_budgetapproved.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetapproved.Size = New System.Drawing.Size(83, 20)
        Me.s_budgetapproved.TabIndex = 97
        Me.s_budgetapproved.TabStop = False
        Me.s_budgetapproved.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RealRate
        '
        Me.RealRate.AcceptsReturn = True
        Me.RealRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.RealRate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RealRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RealRate.Location = New System.Drawing.Point(468, 671)
        Me.RealRate.MaxLength = 0
        Me.RealRate.Name = "RealRate"
        Me.RealRate.ReadOnly = True
        Me.RealRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RealRate.Size = New System.Drawing.Size(67, 20)
        Me.RealRate.TabIndex = 96
        Me.RealRate.TabStop = False
        Me.RealRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaDonor
        '
        Me.QuotaDonor.AcceptsReturn = True
        Me.QuotaDonor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QuotaDonor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaDonor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaDonor.Location = New System.Drawing.Point(846, 125)
        Me.QuotaDonor.MaxLength = 0
        Me.QuotaDonor.Name = "QuotaDonor"
        Me.QuotaDonor.ReadOnly = True
        Me.QuotaDonor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaDonor.Size = New System.Drawing.Size(89, 20)
        Me.QuotaDonor.TabIndex = 81
        Me.QuotaDonor.TabStop = False
        Me.QuotaDonor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuoteTotali
        '
        Me.QuoteTotali.AcceptsReturn = True
        Me.QuoteTotali.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QuoteTotali.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuoteTotali.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuoteTotali.Location = New System.Drawing.Point(640, 125)
        Me.QuoteTotali.MaxLength = 0
        Me.QuoteTotali.Name = "QuoteTotali"
        Me.QuoteTotali.ReadOnly = True
        Me.QuoteTotali.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuoteTotali.Size = New System.Drawing.Size(90, 20)
        Me.QuoteTotali.TabIndex = 79
        Me.QuoteTotali.TabStop = False
        Me.QuoteTotali.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QPLocale
        '
        Me.QPLocale.AcceptsReturn = True
        Me.QPLocale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QPLocale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QPLocale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QPLocale.Location = New System.Drawing.Point(172, 671)
        Me.QPLocale.MaxLength = 0
        Me.QPLocale.Name = "QPLocale"
        Me.QPLocale.ReadOnly = True
        Me.QPLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QPLocale.Size = New System.Drawing.Size(54, 20)
        Me.QPLocale.TabIndex = 74
        Me.QPLocale.TabStop = False
        Me.QPLocale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QOng
        '
        Me.QOng.AcceptsReturn = True
        Me.QOng.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QOng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QOng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QOng.Location = New System.Drawing.Point(228, 671)
        Me.QOng.MaxLength = 0
        Me.QOng.Name = "QOng"
        Me.QOng.ReadOnly = True
        Me.QOng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QOng.Size = New System.Drawing.Size(54, 20)
        Me.QOng.TabIndex = 73
        Me.QOng.TabStop = False
        Me.QOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaAltri
        '
        Me.QuotaAltri.AcceptsReturn = True
        Me.QuotaAltri.BackColor = System.Drawing.Color.White
        Me.QuotaAltri.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaAltri.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaAltri.Location = New System.Drawing.Point(466, 125)
        Me.QuotaAltri.MaxLength = 0
        Me.QuotaAltri.Name = "QuotaAltri"
        Me.QuotaAltri.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaAltri.Size = New System.Drawing.Size(41, 20)
        Me.QuotaAltri.TabIndex = 65
        Me.QuotaAltri.TabStop = False
        Me.QuotaAltri.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaOng
        '
        Me.QuotaOng.AcceptsReturn = True
        Me.QuotaOng.BackColor = System.Drawing.Color.White
        Me.QuotaOng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaOng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaOng.Location = New System.Drawing.Point(288, 125)
        Me.QuotaOng.MaxLength = 0
        Me.QuotaOng.Name = "QuotaOng"
        Me.QuotaOng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaOng.Size = New System.Drawing.Size(41, 20)
        Me.QuotaOng.TabIndex = 63
        Me.QuotaOng.TabStop = False
        Me.QuotaOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaTerzi
        '
        Me.QuotaTerzi.AcceptsReturn = True
        Me.QuotaTerzi.BackColor = System.Drawing.Color.White
        Me.QuotaTerzi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaTerzi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaTerzi.Location = New System.Drawing.Point(126, 125)
        Me.QuotaTerzi.MaxLength = 0
        Me.QuotaTerzi.Name = "QuotaTerzi"
        Me.QuotaTerzi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaTerzi.Size = New System.Drawing.Size(41, 20)
        Me.QuotaTerzi.TabIndex = 62
        Me.QuotaTerzi.TabStop = False
        Me.QuotaTerzi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(418, 39)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(65, 21)
        Me.Combo4.Sorted = True
        Me.Combo4.TabIndex = 60
        Me.Combo4.TabStop = False
        '
        'Budget_2_5
        '
        Me.Budget_2_5.AcceptsReturn = True
        Me.Budget_2_5.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_2_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_2_5.Enabled = False
        Me.Budget_2_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_2_5.Location = New System.Drawing.Point(942, 100)
        Me.Budget_2_5.MaxLength = 0
        Me.Budget_2_5.Name = "Budget_2_5"
        Me.Budget_2_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_2_5.Size = New System.Drawing.Size(82, 20)
        Me.Budget_2_5.TabIndex = 50
        Me.Budget_2_5.TabStop = False
        Me.Budget_2_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_1_1
        '
        Me.Budget_1_1.AcceptsReturn = True
        Me.Budget_1_1.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_1_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_1_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_1_1.Location = New System.Drawing.Point(204, 100)
        Me.Budget_1_1.MaxLength = 0
        Me.Budget_1_1.Name = "Budget_1_1"
        Me.Budget_1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_1_1.Size = New System.Drawing.Size(82, 20)
        Me.Budget_1_1.TabIndex = 49
        Me.Budget_1_1.TabStop = False
        Me.Budget_1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_2_1
        '
        Me.Budget_2_1.AcceptsReturn = True
        Me.Budget_2_1.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_2_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_2_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_2_1.Location = New System.Drawing.Point(286, 100)
        Me.Budget_2_1.MaxLength = 0
        Me.Budget_2_1.Name = "Budget_2_1"
        Me.Budget_2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_2_1.Size = New System.Drawing.Size(82, 20)
        Me.Budget_2_1.TabIndex = 48
        Me.Budget_2_1.TabStop = False
        Me.Budget_2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_1_2
        '
        Me.Budget_1_2.AcceptsReturn = True
        Me.Budget_1_2.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_1_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_1_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_1_2.Location = New System.Drawing.Point(368, 100)
        Me.Budget_1_2.MaxLength = 0
        Me.Budget_1_2.Name = "Budget_1_2"
        Me.Budget_1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_1_2.Size = New System.Drawing.Size(82, 20)
        Me.Budget_1_2.TabIndex = 47
        Me.Budget_1_2.TabStop = False
        Me.Budget_1_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_2_2
        '
        Me.Budget_2_2.AcceptsReturn = True
        Me.Budget_2_2.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_2_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_2_2.Enabled = False
        Me.Budget_2_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_2_2.Location = New System.Drawing.Point(450, 100)
        Me.Budget_2_2.MaxLength = 0
        Me.Budget_2_2.Name = "Budget_2_2"
        Me.Budget_2_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_2_2.Size = New System.Drawing.Size(82, 20)
        Me.Budget_2_2.TabIndex = 46
        Me.Budget_2_2.TabStop = False
        Me.Budget_2_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_1_3
        '
        Me.Budget_1_3.AcceptsReturn = True
        Me.Budget_1_3.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_1_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_1_3.Enabled = False
        Me.Budget_1_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_1_3.Location = New System.Drawing.Point(532, 100)
        Me.Budget_1_3.MaxLength = 0
        Me.Budget_1_3.Name = "Budget_1_3"
        Me.Budget_1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_1_3.Size = New System.Drawing.Size(82, 20)
        Me.Budget_1_3.TabIndex = 45
        Me.Budget_1_3.TabStop = False
        Me.Budget_1_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_2_3
        '
        Me.Budget_2_3.AcceptsReturn = True
        Me.Budget_2_3.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_2_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_2_3.Enabled = False
        Me.Budget_2_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_2_3.Location = New System.Drawing.Point(614, 100)
        Me.Budget_2_3.MaxLength = 0
        Me.Budget_2_3.Name = "Budget_2_3"
        Me.Budget_2_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_2_3.Size = New System.Drawing.Size(82, 20)
        Me.Budget_2_3.TabIndex = 44
        Me.Budget_2_3.TabStop = False
        Me.Budget_2_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_1_4
        '
        Me.Budget_1_4.AcceptsReturn = True
        Me.Budget_1_4.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_1_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_1_4.Enabled = False
        Me.Budget_1_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_1_4.Location = New System.Drawing.Point(696, 100)
        Me.Budget_1_4.MaxLength = 0
        Me.Budget_1_4.Name = "Budget_1_4"
        Me.Budget_1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_1_4.Size = New System.Drawing.Size(82, 20)
        Me.Budget_1_4.TabIndex = 43
        Me.Budget_1_4.TabStop = False
        Me.Budget_1_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_2_4
        '
        Me.Budget_2_4.AcceptsReturn = True
        Me.Budget_2_4.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_2_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_2_4.Enabled = False
        Me.Budget_2_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_2_4.Location = New System.Drawing.Point(778, 100)
        Me.Budget_2_4.MaxLength = 0
        Me.Budget_2_4.Name = "Budget_2_4"
        Me.Budget_2_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_2_4.Size = New System.Drawing.Size(82, 20)
        Me.Budget_2_4.TabIndex = 42
        Me.Budget_2_4.TabStop = False
        Me.Budget_2_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_1_5
        '
        Me.Budget_1_5.AcceptsReturn = True
        Me.Budget_1_5.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_1_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_1_5.Enabled = False
        Me.Budget_1_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_1_5.Location = New System.Drawing.Point(860, 100)
        Me.Budget_1_5.MaxLength = 0
        Me.Budget_1_5.Name = "Budget_1_5"
        Me.Budget_1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_1_5.Size = New System.Drawing.Size(82, 20)
        Me.Budget_1_5.TabIndex = 41
        Me.Budget_1_5.TabStop = False
        Me.Budget_1_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_1_6
        '
        Me.Budget_1_6.AcceptsReturn = True
        Me.Budget_1_6.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_1_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_1_6.Enabled = False
        Me.Budget_1_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_1_6.Location = New System.Drawing.Point(1024, 100)
        Me.Budget_1_6.MaxLength = 0
        Me.Budget_1_6.Name = "Budget_1_6"
        Me.Budget_1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_1_6.Size = New System.Drawing.Size(82, 20)
        Me.Budget_1_6.TabIndex = 40
        Me.Budget_1_6.TabStop = False
        Me.Budget_1_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Budget_2_6
        '
        Me.Budget_2_6.AcceptsReturn = True
        Me.Budget_2_6.BackColor = System.Drawing.SystemColors.Info
        Me.Budget_2_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Budget_2_6.Enabled = False
        Me.Budget_2_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Budget_2_6.Location = New System.Drawing.Point(1106, 100)
        Me.Budget_2_6.MaxLength = 0
        Me.Budget_2_6.Name = "Budget_2_6"
        Me.Budget_2_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Budget_2_6.Size = New System.Drawing.Size(82, 20)
        Me.Budget_2_6.TabIndex = 39
        Me.Budget_2_6.TabStop = False
        Me.Budget_2_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaForfait
        '
        Me.QuotaForfait.AcceptsReturn = True
        Me.QuotaForfait.BackColor = System.Drawing.Color.White
        Me.QuotaForfait.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaForfait.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaForfait.Location = New System.Drawing.Point(147, 100)
        Me.QuotaForfait.MaxLength = 0
        Me.QuotaForfait.Name = "QuotaForfait"
        Me.QuotaForfait.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaForfait.Size = New System.Drawing.Size(55, 20)
        Me.QuotaForfait.TabIndex = 34
        Me.QuotaForfait.TabStop = False
        Me.QuotaForfait.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(950, 642)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(121, 57)
        Me.Command3.TabIndex = 33
        Me.Command3.Text = "Delete Row"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.PercPart)
        Me.Frame2.Controls.Add(Me.PercOng)
        Me.Frame2.Controls.Add(Me.PercAltri)
        Me.Frame2.Controls.Add(Me.TotaleAltri)
        Me.Frame2.Controls.Add(Me.TotaleOcontribution)
        Me.Frame2.Controls.Add(Me.TotalePcontribution)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.Label14)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame2.Location = New System.Drawing.Point(550, 586)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(329, 113)
        Me.Frame2.TabIndex = 28
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Contributions in Euro"
        '
        'PercPart
        '
        Me.PercPart.AcceptsReturn = True
        Me.PercPart.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PercPart.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PercPart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PercPart.Location = New System.Drawing.Point(51, 64)
        Me.PercPart.MaxLength = 0
        Me.PercPart.Name = "PercPart"
        Me.PercPart.ReadOnly = True
        Me.PercPart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PercPart.Size = New System.Drawing.Size(54, 20)
        Me.PercPart.TabIndex = 71
        Me.PercPart.TabStop = False
        Me.PercPart.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PercOng
        '
        Me.PercOng.AcceptsReturn = True
        Me.PercOng.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PercOng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PercOng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PercOng.Location = New System.Drawing.Point(155, 64)
        Me.PercOng.MaxLength = 0
        Me.PercOng.Name = "PercOng"
        Me.PercOng.ReadOnly = True
        Me.PercOng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PercOng.Size = New System.Drawing.Size(54, 20)
        Me.PercOng.TabIndex = 70
        Me.PercOng.TabStop = False
        Me.PercOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PercAltri
        '
        Me.PercAltri.AcceptsReturn = True
        Me.PercAltri.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PercAltri.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PercAltri.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PercAltri.Location = New System.Drawing.Point(259, 64)
        Me.PercAltri.MaxLength = 0
        Me.PercAltri.Name = "PercAltri"
        Me.PercAltri.ReadOnly = True
        Me.PercAltri.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PercAltri.Size = New System.Drawing.Size(54, 20)
        Me.PercAltri.TabIndex = 69
        Me.PercAltri.TabStop = False
        Me.PercAltri.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleAltri
        '
        Me.TotaleAltri.AcceptsReturn = True
        Me.TotaleAltri.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleAltri.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleAltri.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleAltri.Location = New System.Drawing.Point(216, 44)
        Me.TotaleAltri.MaxLength = 0
        Me.TotaleAltri.Name = "TotaleAltri"
        Me.TotaleAltri.ReadOnly = True
        Me.TotaleAltri.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleAltri.Size = New System.Drawing.Size(97, 20)
        Me.TotaleAltri.TabIndex = 67
        Me.TotaleAltri.TabStop = False
        Me.TotaleAltri.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleOcontribution
        '
        Me.TotaleOcontribution.AcceptsReturn = True
        Me.TotaleOcontribution.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleOcontribution.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleOcontribution.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleOcontribution.Location = New System.Drawing.Point(112, 44)
        Me.TotaleOcontribution.MaxLength = 0
        Me.TotaleOcontribution.Name = "TotaleOcontribution"
        Me.TotaleOcontribution.ReadOnly = True
        Me.TotaleOcontribution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleOcontribution.Size = New System.Drawing.Size(97, 20)
        Me.TotaleOcontribution.TabIndex = 30
        Me.TotaleOcontribution.TabStop = False
        Me.TotaleOcontribution.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalePcontribution
        '
        Me.TotalePcontribution.AcceptsReturn = True
        Me.TotalePcontribution.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotalePcontribution.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotalePcontribution.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotalePcontribution.Location = New System.Drawing.Point(8, 44)
        Me.TotalePcontribution.MaxLength = 0
        Me.TotalePcontribution.Name = "TotalePcontribution"
        Me.TotalePcontribution.ReadOnly = True
        Me.TotalePcontribution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotalePcontribution.Size = New System.Drawing.Size(97, 20)
        Me.TotalePcontribution.TabIndex = 29
        Me.TotalePcontribution.TabStop = False
        Me.TotalePcontribution.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(7, 66)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(41, 15)
        Me.Label15.TabIndex = 72
        Me.Label15.Text = "%"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(216, 28)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(97, 17)
        Me.Label14.TabIndex = 68
        Me.Label14.Text = "Other"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(112, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(97, 17)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "NGO"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(8, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(97, 17)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Partner"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Bilancio
        '
        Me.Bilancio.AcceptsReturn = True
        Me.Bilancio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Bilancio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bilancio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Bilancio.Location = New System.Drawing.Point(876, 39)
        Me.Bilancio.MaxLength = 0
        Me.Bilancio.Name = "Bilancio"
        Me.Bilancio.ReadOnly = True
        Me.Bilancio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bilancio.Size = New System.Drawing.Size(92, 20)
        Me.Bilancio.TabIndex = 25
        Me.Bilancio.TabStop = False
        Me.Bilancio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Bilancio.Visible = False
        '
        'Text85
        '
        Me.Text85.AcceptsReturn = True
        Me.Text85.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text85.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text85.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text85.Location = New System.Drawing.Point(430, 610)
        Me.Text85.MaxLength = 0
        Me.Text85.Name = "Text85"
        Me.Text85.ReadOnly = True
        Me.Text85.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text85.Size = New System.Drawing.Size(105, 20)
        Me.Text85.TabIndex = 18
        Me.Text85.TabStop = False
        Me.Text85.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Testo39
        '
        Me.Testo39.AcceptsReturn = True
        Me.Testo39.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Testo39.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Testo39.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Testo39.Location = New System.Drawing.Point(430, 634)
        Me.Testo39.MaxLength = 0
        Me.Testo39.Name = "Testo39"
        Me.Testo39.ReadOnly = True
        Me.Testo39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Testo39.Size = New System.Drawing.Size(105, 20)
        Me.Testo39.TabIndex = 17
        Me.Testo39.TabStop = False
        Me.Testo39.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Text83
        '
        Me.Text83.AcceptsReturn = True
        Me.Text83.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text83.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text83.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text83.Location = New System.Drawing.Point(318, 610)
        Me.Text83.MaxLength = 0
        Me.Text83.Name = "Text83"
        Me.Text83.ReadOnly = True
        Me.Text83.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text83.Size = New System.Drawing.Size(105, 20)
        Me.Text83.TabIndex = 16
        Me.Text83.TabStop = False
        Me.Text83.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoBudget
        '
        Me.SaldoBudget.AcceptsReturn = True
        Me.SaldoBudget.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoBudget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoBudget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoBudget.Location = New System.Drawing.Point(318, 634)
        Me.SaldoBudget.MaxLength = 0
        Me.SaldoBudget.Name = "SaldoBudget"
        Me.SaldoBudget.ReadOnly = True
        Me.SaldoBudget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoBudget.Size = New System.Drawing.Size(105, 20)
        Me.SaldoBudget.TabIndex = 15
        Me.SaldoBudget.TabStop = False
        Me.SaldoBudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(1076, 586)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(121, 57)
        Me.Command2.TabIndex = 13
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'valute
        '
        Me.valute.AcceptsReturn = True
        Me.valute.BackColor = System.Drawing.Color.Red
        Me.valute.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.valute.ForeColor = System.Drawing.SystemColors.WindowText
        Me.valute.Location = New System.Drawing.Point(903, 39)
        Me.valute.MaxLength = 0
        Me.valute.Name = "valute"
        Me.valute.ReadOnly = True
        Me.valute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.valute.Size = New System.Drawing.Size(89, 20)
        Me.valute.TabIndex = 9
        Me.valute.TabStop = False
        Me.valute.Visible = False
        '
        'Nomeconto
        '
        Me.Nomeconto.AcceptsReturn = True
        Me.Nomeconto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nomeconto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nomeconto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nomeconto.Location = New System.Drawing.Point(615, 39)
        Me.Nomeconto.MaxLength = 0
        Me.Nomeconto.Name = "Nomeconto"
        Me.Nomeconto.ReadOnly = True
        Me.Nomeconto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nomeconto.Size = New System.Drawing.Size(258, 20)
        Me.Nomeconto.TabIndex = 8
        Me.Nomeconto.TabStop = False
        '
        'revisione
        '
        Me.revisione.AcceptsReturn = True
        Me.revisione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.revisione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.revisione.Enabled = False
        Me.revisione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.revisione.Location = New System.Drawing.Point(63, 39)
        Me.revisione.MaxLength = 0
        Me.revisione.Name = "revisione"
        Me.revisione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.revisione.Size = New System.Drawing.Size(41, 20)
        Me.revisione.TabIndex = 7
        Me.revisione.TabStop = False
        '
        'Id
        '
        Me.Id.AcceptsReturn = True
        Me.Id.BackColor = System.Drawing.Color.Red
        Me.Id.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Id.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Id.Location = New System.Drawing.Point(974, 37)
        Me.Id.MaxLength = 0
        Me.Id.Name = "Id"
        Me.Id.ReadOnly = True
        Me.Id.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Id.Size = New System.Drawing.Size(73, 20)
        Me.Id.TabIndex = 5
        Me.Id.TabStop = False
        Me.Id.Visible = False
        '
        'Contoreport
        '
        Me.Contoreport.AcceptsReturn = True
        Me.Contoreport.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Contoreport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Contoreport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Contoreport.Location = New System.Drawing.Point(484, 39)
        Me.Contoreport.MaxLength = 0
        Me.Contoreport.Name = "Contoreport"
        Me.Contoreport.ReadOnly = True
        Me.Contoreport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Contoreport.Size = New System.Drawing.Size(129, 20)
        Me.Contoreport.TabIndex = 4
        Me.Contoreport.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 702)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1194, 9)
        Me.ProgressBar1.TabIndex = 24
        Me.ProgressBar1.Visible = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
        Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid1.ColumnHeadersHeight = 41
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(4, 151)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid1.RowHeadersWidth = 20
        Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.RowTemplate.ReadOnly = True
        Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid1.ShowCellErrors = False
        Me.DataGrid1.ShowEditingIcon = False
        Me.DataGrid1.ShowRowErrors = False
        Me.DataGrid1.Size = New System.Drawing.Size(1194, 391)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 0
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Info
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(468, 657)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(67, 17)
        Me.Label23.TabIndex = 101
        Me.Label23.Text = "Rate"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Info
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(383, 657)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(83, 17)
        Me.Label22.TabIndex = 100
        Me.Label22.Text = "Total"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Info
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(300, 657)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(83, 17)
        Me.Label21.TabIndex = 99
        Me.Label21.Text = "Totale  Euro"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(737, 128)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(112, 17)
        Me.Label19.TabIndex = 82
        Me.Label19.Text = "Donor contribution"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(536, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(93, 17)
        Me.Label2.TabIndex = 80
        Me.Label2.Text = "Totali from donors"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TTTLabel
        '
        Me.TTTLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TTTLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TTTLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TTTLabel.Location = New System.Drawing.Point(15, 128)
        Me.TTTLabel.Name = "TTTLabel"
        Me.TTTLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TTTLabel.Size = New System.Drawing.Size(109, 17)
        Me.TTTLabel.TabIndex = 78
        Me.TTTLabel.Text = "Local Partner"
        Me.TTTLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Info
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(132, 672)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(41, 17)
        Me.Label18.TabIndex = 77
        Me.Label18.Text = "%"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Info
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(174, 657)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(53, 17)
        Me.Label17.TabIndex = 76
        Me.Label17.Text = "Partner"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Info
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(228, 657)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(53, 17)
        Me.Label16.TabIndex = 75
        Me.Label16.Text = "NGO"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-195, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(1598, 28)
        Me.Label25.TabIndex = 66
        Me.Label25.Text = "Budget for the period"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(342, 128)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(118, 17)
        Me.Label13.TabIndex = 64
        Me.Label13.Text = "From Others"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Etichetta14
        '
        Me.Etichetta14.AutoSize = True
        Me.Etichetta14.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta14.Location = New System.Drawing.Point(347, 42)
        Me.Etichetta14.Name = "Etichetta14"
        Me.Etichetta14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta14.Size = New System.Drawing.Size(49, 13)
        Me.Etichetta14.TabIndex = 61
        Me.Etichetta14.Text = "Currency"
        '
        'Nove
        '
        Me.Nove.BackColor = System.Drawing.SystemColors.Control
        Me.Nove.Cursor = System.Windows.Forms.Cursors.Default
        Me.Nove.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Nove.Location = New System.Drawing.Point(860, 80)
        Me.Nove.Name = "Nove"
        Me.Nove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nove.Size = New System.Drawing.Size(82, 17)
        Me.Nove.TabIndex = 59
        Me.Nove.Text = "Label11"
        Me.Nove.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Otto
        '
        Me.Otto.BackColor = System.Drawing.SystemColors.Control
        Me.Otto.Cursor = System.Windows.Forms.Cursors.Default
        Me.Otto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Otto.Location = New System.Drawing.Point(778, 80)
        Me.Otto.Name = "Otto"
        Me.Otto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Otto.Size = New System.Drawing.Size(82, 17)
        Me.Otto.TabIndex = 58
        Me.Otto.Text = "Label10"
        Me.Otto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Quattro
        '
        Me.Quattro.BackColor = System.Drawing.SystemColors.Control
        Me.Quattro.Cursor = System.Windows.Forms.Cursors.Default
        Me.Quattro.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Quattro.Location = New System.Drawing.Point(450, 80)
        Me.Quattro.Name = "Quattro"
        Me.Quattro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quattro.Size = New System.Drawing.Size(82, 17)
        Me.Quattro.TabIndex = 57
        Me.Quattro.Text = "Label6"
        Me.Quattro.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Cinque
        '
        Me.Cinque.BackColor = System.Drawing.SystemColors.Control
        Me.Cinque.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cinque.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Cinque.Location = New System.Drawing.Point(532, 80)
        Me.Cinque.Name = "Cinque"
        Me.Cinque.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cinque.Size = New System.Drawing.Size(82, 17)
        Me.Cinque.TabIndex = 56
        Me.Cinque.Text = "Label7"
        Me.Cinque.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Sei
        '
        Me.Sei.BackColor = System.Drawing.SystemColors.Control
        Me.Sei.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sei.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Sei.Location = New System.Drawing.Point(614, 80)
        Me.Sei.Name = "Sei"
        Me.Sei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sei.Size = New System.Drawing.Size(82, 17)
        Me.Sei.TabIndex = 55
        Me.Sei.Text = "Label8"
        Me.Sei.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Sette
        '
        Me.Sette.BackColor = System.Drawing.SystemColors.Control
        Me.Sette.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sette.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Sette.Location = New System.Drawing.Point(696, 80)
        Me.Sette.Name = "Sette"
        Me.Sette.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sette.Size = New System.Drawing.Size(82, 17)
        Me.Sette.TabIndex = 54
        Me.Sette.Text = "Label9"
        Me.Sette.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Undici
        '
        Me.Undici.BackColor = System.Drawing.SystemColors.Control
        Me.Undici.Cursor = System.Windows.Forms.Cursors.Default
        Me.Undici.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Undici.Location = New System.Drawing.Point(1024, 80)
        Me.Undici.Name = "Undici"
        Me.Undici.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Undici.Size = New System.Drawing.Size(82, 17)
        Me.Undici.TabIndex = 53
        Me.Undici.Text = "31/12/2025"
        Me.Undici.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Dodici
        '
        Me.Dodici.BackColor = System.Drawing.SystemColors.Control
        Me.Dodici.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dodici.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Dodici.Location = New System.Drawing.Point(1106, 80)
        Me.Dodici.Name = "Dodici"
        Me.Dodici.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dodici.Size = New System.Drawing.Size(82, 17)
        Me.Dodici.TabIndex = 52
        Me.Dodici.Text = "31/12/2025"
        Me.Dodici.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Dieci
        '
        Me.Dieci.BackColor = System.Drawing.SystemColors.Control
        Me.Dieci.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dieci.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Dieci.Location = New System.Drawing.Point(942, 80)
        Me.Dieci.Name = "Dieci"
        Me.Dieci.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dieci.Size = New System.Drawing.Size(82, 17)
        Me.Dieci.TabIndex = 51
        Me.Dieci.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Tre
        '
        Me.Tre.BackColor = System.Drawing.SystemColors.Control
        Me.Tre.Cursor = System.Windows.Forms.Cursors.Default
        Me.Tre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Tre.Location = New System.Drawing.Point(368, 80)
        Me.Tre.Name = "Tre"
        Me.Tre.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tre.Size = New System.Drawing.Size(82, 17)
        Me.Tre.TabIndex = 38
        Me.Tre.Text = "Label5"
        Me.Tre.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Due
        '
        Me.Due.BackColor = System.Drawing.SystemColors.Control
        Me.Due.Cursor = System.Windows.Forms.Cursors.Default
        Me.Due.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Due.Location = New System.Drawing.Point(286, 80)
        Me.Due.Name = "Due"
        Me.Due.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Due.Size = New System.Drawing.Size(82, 17)
        Me.Due.TabIndex = 37
        Me.Due.Text = "Label4"
        Me.Due.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Uno
        '
        Me.Uno.BackColor = System.Drawing.SystemColors.Control
        Me.Uno.Cursor = System.Windows.Forms.Cursors.Default
        Me.Uno.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Uno.Location = New System.Drawing.Point(204, 80)
        Me.Uno.Name = "Uno"
        Me.Uno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Uno.Size = New System.Drawing.Size(82, 17)
        Me.Uno.TabIndex = 36
        Me.Uno.Text = "Label2"
        Me.Uno.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'CLabel
        '
        Me.CLabel.BackColor = System.Drawing.SystemColors.Control
        Me.CLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.CLabel.Location = New System.Drawing.Point(147, 63)
        Me.CLabel.Name = "CLabel"
        Me.CLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CLabel.Size = New System.Drawing.Size(51, 34)
        Me.CLabel.TabIndex = 35
        Me.CLabel.Text = "Rate - Forfait"
        Me.CLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(173, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(117, 17)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Own Contribution"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(11, 613)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(101, 80)
        Me.Label20.TabIndex = 26
        Me.Label20.Text = "Trial B. previous period"
        Me.Label20.Visible = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Info
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(318, 594)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(217, 17)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Row                  Total"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(127, 39)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(129, 17)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Tasso di cambio in  �"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Info
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(126, 611)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(185, 17)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Expenditures in Euro "
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Info
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(126, 637)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(191, 17)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Budget to be shared (0 = OK)"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Info
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(118, 588)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(425, 111)
        Me.Label8.TabIndex = 14
        '
        't_spese
        '
        Me.t_spese.BackColor = System.Drawing.SystemColors.Control
        Me.t_spese.Cursor = System.Windows.Forms.Cursors.Default
        Me.t_spese.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.t_spese.Location = New System.Drawing.Point(200, 0)
        Me.t_spese.Name = "t_spese"
        Me.t_spese.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.t_spese.Size = New System.Drawing.Size(97, 17)
        Me.t_spese.TabIndex = 11
        Me.t_spese.Text = "Total expenses"
        Me.t_spese.Visible = False
        '
        't_spese_e
        '
        Me.t_spese_e.BackColor = System.Drawing.SystemColors.Control
        Me.t_spese_e.Cursor = System.Windows.Forms.Cursors.Default
        Me.t_spese_e.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.t_spese_e.Location = New System.Drawing.Point(877, 28)
        Me.t_spese_e.Name = "t_spese_e"
        Me.t_spese_e.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.t_spese_e.Size = New System.Drawing.Size(125, 17)
        Me.t_spese_e.TabIndex = 10
        Me.t_spese_e.Text = "Totale Spese �"
        Me.t_spese_e.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(-1, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(65, 17)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Revision"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(12, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(60, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Budget"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(942, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(65, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Expenses"
        Me.Label1.Visible = False
        '
        'Testo27
        '
        Me.Testo27.BackColor = System.Drawing.SystemColors.Control
        Me.Testo27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Testo27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Testo27.Location = New System.Drawing.Point(72, 80)
        Me.Testo27.Name = "Testo27"
        Me.Testo27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Testo27.Size = New System.Drawing.Size(73, 17)
        Me.Testo27.TabIndex = 12
        Me.Testo27.Text = "Label3"
        Me.Testo27.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGrid2.ColumnHeadersHeight = 32
        Me.DataGrid2.ColumnHeadersVisible = False
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(4, 542)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGrid2.RowHeadersWidth = 20
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 32
        Me.DataGrid2.RowTemplate.ReadOnly = True
        Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid2.ShowCellErrors = False
        Me.DataGrid2.ShowEditingIcon = False
        Me.DataGrid2.ShowRowErrors = False
        Me.DataGrid2.Size = New System.Drawing.Size(1194, 29)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 102
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Button21
        '
        Me.Button21.BackColor = System.Drawing.SystemColors.Control
        Me.Button21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button21.Image = CType(resources.GetObject("Button21.Image"), System.Drawing.Image)
        Me.Button21.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button21.Location = New System.Drawing.Point(950, 584)
        Me.Button21.Margin = New System.Windows.Forms.Padding(2)
        Me.Button21.Name = "Button21"
        Me.Button21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button21.Size = New System.Drawing.Size(121, 57)
        Me.Button21.TabIndex = 103
        Me.Button21.Text = "Budget AICS"
        Me.Button21.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button21.UseVisualStyleBackColor = False
        '
        'Gestione_budget
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1203, 711)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.s_budgetapprovedValuta)
        Me.Controls.Add(Me.s_budgetapproved)
        Me.Controls.Add(Me.RealRate)
        Me.Controls.Add(Me.QuotaDonor)
        Me.Controls.Add(Me.QuoteTotali)
        Me.Controls.Add(Me.QPLocale)
        Me.Controls.Add(Me.QOng)
        Me.Controls.Add(Me.QuotaAltri)
        Me.Controls.Add(Me.QuotaOng)
        Me.Controls.Add(Me.QuotaTerzi)
        Me.Controls.Add(Me.Combo4)
        Me.Controls.Add(Me.Budget_2_5)
        Me.Controls.Add(Me.Budget_1_1)
        Me.Controls.Add(Me.Budget_2_1)
        Me.Controls.Add(Me.Budget_1_2)
        Me.Controls.Add(Me.Budget_2_2)
        Me.Controls.Add(Me.Budget_1_3)
        Me.Controls.Add(Me.Budget_2_3)
        Me.Controls.Add(Me.Budget_1_4)
        Me.Controls.Add(Me.Budget_2_4)
        Me.Controls.Add(Me.Budget_1_5)
        Me.Controls.Add(Me.Budget_1_6)
        Me.Controls.Add(Me.Budget_2_6)
        Me.Controls.Add(Me.QuotaForfait)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Bilancio)
        Me.Controls.Add(Me.RateOfExchange)
        Me.Controls.Add(Me.Text85)
        Me.Controls.Add(Me.Testo39)
        Me.Controls.Add(Me.Text83)
        Me.Controls.Add(Me.SaldoBudget)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.valute)
        Me.Controls.Add(Me.BudgetApproved)
        Me.Controls.Add(Me.Nomeconto)
        Me.Controls.Add(Me.revisione)
        Me.Controls.Add(Me.Id)
        Me.Controls.Add(Me.Contoreport)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TTTLabel)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Etichetta14)
        Me.Controls.Add(Me.Nove)
        Me.Controls.Add(Me.Otto)
        Me.Controls.Add(Me.Quattro)
        Me.Controls.Add(Me.Cinque)
        Me.Controls.Add(Me.Sei)
        Me.Controls.Add(Me.Sette)
        Me.Controls.Add(Me.Undici)
        Me.Controls.Add(Me.Dodici)
        Me.Controls.Add(Me.Dieci)
        Me.Controls.Add(Me.Tre)
        Me.Controls.Add(Me.Due)
        Me.Controls.Add(Me.Uno)
        Me.Controls.Add(Me.CLabel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.t_spese)
        Me.Controls.Add(Me.t_spese_e)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Testo27)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(17, 23)
        Me.MaximizeBox = False
        Me.Name = "Gestione_budget"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
