Partial Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_BudgetReportAndSALExtra))
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AltriDebiti = New System.Windows.Forms.TextBox
        Me.RimbRicevuti = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.SpesoItalia = New System.Windows.Forms.TextBox
        Me.SpesoLoco = New System.Windows.Forms.TextBox
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.DataRendiconto = New System.Windows.Forms.TextBox
        Me.UltimoReport = New System.Windows.Forms.TextBox
        Me.Frame5 = New System.Windows.Forms.GroupBox
        Me.QuotaPartners0 = New System.Windows.Forms.TextBox
        Me.QuotaOng0 = New System.Windows.Forms.TextBox
        Me.QuotaPartners1 = New System.Windows.Forms.TextBox
        Me.QuotaOng1 = New System.Windows.Forms.TextBox
        Me.PQuotaOng = New System.Windows.Forms.TextBox
        Me.PQuotaPartners = New System.Windows.Forms.TextBox
        Me.Forfait1 = New System.Windows.Forms.TextBox
        Me.Forfait0 = New System.Windows.Forms.TextBox
        Me.PForfait = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.AtDisposal = New System.Windows.Forms.TextBox
        Me.LoanSent = New System.Windows.Forms.TextBox
        Me.LoanRec = New System.Windows.Forms.TextBox
        Me.RimbAOng = New System.Windows.Forms.TextBox
        Me.PercDone = New System.Windows.Forms.TextBox
        Me.s_budgetapproved = New System.Windows.Forms.TextBox
        Me.S_contabilitàElegibile = New System.Windows.Forms.TextBox
        Me.S_Report = New System.Windows.Forms.TextBox
        Me.InizioBK = New System.Windows.Forms.TextBox
        Me.FineBk = New System.Windows.Forms.TextBox
        Me.Colonne = New System.Windows.Forms.TextBox
        Me.Revisions = New System.Windows.Forms.TextBox
        Me.Option51 = New System.Windows.Forms.RadioButton
        Me.Option50 = New System.Windows.Forms.RadioButton
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.ComboLingua = New System.Windows.Forms.ComboBox
        Me.ForLocoDaHQ = New System.Windows.Forms.TextBox
        Me.OngFornitoriLoco = New System.Windows.Forms.TextBox
        Me.DebitiFornitori = New System.Windows.Forms.TextBox
        Me.SaldoCash = New System.Windows.Forms.TextBox
        Me.FornitoriLoco = New System.Windows.Forms.TextBox
        Me.BankBalance = New System.Windows.Forms.TextBox
        Me.SaldoRicevuti = New System.Windows.Forms.TextBox
        Me.Ricevuto = New System.Windows.Forms.TextBox
        Me.Speso = New System.Windows.Forms.TextBox
        Me.ExpLoco = New System.Windows.Forms.TextBox
        Me.SafeBalance = New System.Windows.Forms.TextBox
        Me.SaldoDisponibile = New System.Windows.Forms.TextBox
        Me.Sent = New System.Windows.Forms.TextBox
        Me.Introiti = New System.Windows.Forms.TextBox
        Me.OngLocoCash = New System.Windows.Forms.TextBox
        Me.s_budgetapproved1 = New System.Windows.Forms.TextBox
        Me.S_contabilità1 = New System.Windows.Forms.TextBox
        Me.Text2 = New System.Windows.Forms.TextBox
        Me.DataImport = New System.Windows.Forms.TextBox
        Me.CheckA = New System.Windows.Forms.CheckBox
        Me.DataInizio = New System.Windows.Forms.TextBox
        Me.DataFine = New System.Windows.Forms.TextBox
        Me.DataClose = New System.Windows.Forms.TextBox
        Me.DataAvvio = New System.Windows.Forms.TextBox
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.Elenco = New System.Data.DataTable
        Me.DataGrid1 = New System.Windows.Forms.DataGridView
        Me.RiepilogoProgetto = New System.Data.DataTable
        Me.DataGridCovers = New System.Windows.Forms.DataGridView
        Me.Label40 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.DataFinCover = New System.Windows.Forms.TextBox
        Me.DataInCover = New System.Windows.Forms.TextBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.DCSede = New System.Windows.Forms.ComboBox
        Me.DCBItem = New System.Windows.Forms.ComboBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Option4 = New System.Windows.Forms.RadioButton
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.DataGrid2 = New System.Windows.Forms.DataGridView
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
        Me.Label28 = New System.Windows.Forms.Label
        Me.Tassi = New System.Data.DataTable
        Me.DCValute = New System.Windows.Forms.ComboBox
        Me.DCInterim = New System.Windows.Forms.ComboBox
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.DatafinetransEtichetta = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Etichetta29 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.DataGrid3 = New System.Windows.Forms.DataGridView
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Command40 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Command36 = New System.Windows.Forms.Button
        Me.Command24 = New System.Windows.Forms.Button
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Button5 = New System.Windows.Forms.Button
        Me.Command22 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.CommandEco = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Command41 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Command39 = New System.Windows.Forms.Button
        Me.CommandFin = New System.Windows.Forms.Button
        Me.Command27 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Command46 = New System.Windows.Forms.Button
        Me.Command38 = New System.Windows.Forms.Button
        Me.Command37 = New System.Windows.Forms.Button
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.CommandClose = New System.Windows.Forms.Button
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame5.SuspendLayout()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RiepilogoProgetto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridCovers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tassi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'AltriDebiti
        '
        Me.AltriDebiti.AcceptsReturn = True
        Me.AltriDebiti.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AltriDebiti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AltriDebiti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AltriDebiti.Location = New System.Drawing.Point(1215, 340)
        Me.AltriDebiti.Margin = New System.Windows.Forms.Padding(4)
        Me.AltriDebiti.MaxLength = 30
        Me.AltriDebiti.Name = "AltriDebiti"
        Me.AltriDebiti.ReadOnly = True
        Me.AltriDebiti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AltriDebiti.Size = New System.Drawing.Size(95, 20)
        Me.AltriDebiti.TabIndex = 124
        Me.AltriDebiti.TabStop = False
        Me.AltriDebiti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RimbRicevuti
        '
        Me.RimbRicevuti.AcceptsReturn = True
        Me.RimbRicevuti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.RimbRicevuti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RimbRicevuti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RimbRicevuti.Location = New System.Drawing.Point(1214, 550)
        Me.RimbRicevuti.Margin = New System.Windows.Forms.Padding(4)
        Me.RimbRicevuti.MaxLength = 30
        Me.RimbRicevuti.Name = "RimbRicevuti"
        Me.RimbRicevuti.ReadOnly = True
        Me.RimbRicevuti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RimbRicevuti.Size = New System.Drawing.Size(95, 20)
        Me.RimbRicevuti.TabIndex = 122
        Me.RimbRicevuti.TabStop = False
        Me.RimbRicevuti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.SpesoItalia)
        Me.Frame1.Controls.Add(Me.SpesoLoco)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(1042, 628)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(268, 50)
        Me.Frame1.TabIndex = 119
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Exp ITA     *     Exp On Field *"
        '
        'SpesoItalia
        '
        Me.SpesoItalia.AcceptsReturn = True
        Me.SpesoItalia.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SpesoItalia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SpesoItalia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SpesoItalia.Location = New System.Drawing.Point(11, 20)
        Me.SpesoItalia.Margin = New System.Windows.Forms.Padding(4)
        Me.SpesoItalia.MaxLength = 30
        Me.SpesoItalia.Name = "SpesoItalia"
        Me.SpesoItalia.ReadOnly = True
        Me.SpesoItalia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpesoItalia.Size = New System.Drawing.Size(112, 20)
        Me.SpesoItalia.TabIndex = 121
        Me.SpesoItalia.TabStop = False
        Me.SpesoItalia.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SpesoLoco
        '
        Me.SpesoLoco.AcceptsReturn = True
        Me.SpesoLoco.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SpesoLoco.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SpesoLoco.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SpesoLoco.Location = New System.Drawing.Point(128, 20)
        Me.SpesoLoco.Margin = New System.Windows.Forms.Padding(4)
        Me.SpesoLoco.MaxLength = 30
        Me.SpesoLoco.Name = "SpesoLoco"
        Me.SpesoLoco.ReadOnly = True
        Me.SpesoLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpesoLoco.Size = New System.Drawing.Size(124, 20)
        Me.SpesoLoco.TabIndex = 120
        Me.SpesoLoco.TabStop = False
        Me.SpesoLoco.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.DataRendiconto)
        Me.Frame3.Controls.Add(Me.UltimoReport)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(1042, 577)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(268, 50)
        Me.Frame3.TabIndex = 116
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Last Report"
        '
        'DataRendiconto
        '
        Me.DataRendiconto.AcceptsReturn = True
        Me.DataRendiconto.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataRendiconto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataRendiconto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataRendiconto.Location = New System.Drawing.Point(11, 20)
        Me.DataRendiconto.Margin = New System.Windows.Forms.Padding(4)
        Me.DataRendiconto.MaxLength = 30
        Me.DataRendiconto.Name = "DataRendiconto"
        Me.DataRendiconto.ReadOnly = True
        Me.DataRendiconto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataRendiconto.Size = New System.Drawing.Size(96, 20)
        Me.DataRendiconto.TabIndex = 118
        Me.DataRendiconto.TabStop = False
        Me.DataRendiconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'UltimoReport
        '
        Me.UltimoReport.AcceptsReturn = True
        Me.UltimoReport.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UltimoReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.UltimoReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UltimoReport.Location = New System.Drawing.Point(117, 20)
        Me.UltimoReport.Margin = New System.Windows.Forms.Padding(4)
        Me.UltimoReport.MaxLength = 30
        Me.UltimoReport.Name = "UltimoReport"
        Me.UltimoReport.ReadOnly = True
        Me.UltimoReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UltimoReport.Size = New System.Drawing.Size(139, 20)
        Me.UltimoReport.TabIndex = 117
        Me.UltimoReport.TabStop = False
        Me.UltimoReport.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.QuotaPartners0)
        Me.Frame5.Controls.Add(Me.QuotaOng0)
        Me.Frame5.Controls.Add(Me.QuotaPartners1)
        Me.Frame5.Controls.Add(Me.QuotaOng1)
        Me.Frame5.Controls.Add(Me.PQuotaOng)
        Me.Frame5.Controls.Add(Me.PQuotaPartners)
        Me.Frame5.Controls.Add(Me.Forfait1)
        Me.Frame5.Controls.Add(Me.Forfait0)
        Me.Frame5.Controls.Add(Me.PForfait)
        Me.Frame5.Controls.Add(Me.Label34)
        Me.Frame5.Controls.Add(Me.Label33)
        Me.Frame5.Controls.Add(Me.Label27)
        Me.Frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame5.Location = New System.Drawing.Point(1042, 678)
        Me.Frame5.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(268, 119)
        Me.Frame5.TabIndex = 102
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Grants"
        '
        'QuotaPartners0
        '
        Me.QuotaPartners0.AcceptsReturn = True
        Me.QuotaPartners0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.QuotaPartners0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaPartners0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaPartners0.Location = New System.Drawing.Point(91, 64)
        Me.QuotaPartners0.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaPartners0.MaxLength = 30
        Me.QuotaPartners0.Name = "QuotaPartners0"
        Me.QuotaPartners0.ReadOnly = True
        Me.QuotaPartners0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaPartners0.Size = New System.Drawing.Size(79, 20)
        Me.QuotaPartners0.TabIndex = 111
        Me.QuotaPartners0.TabStop = False
        Me.QuotaPartners0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaOng0
        '
        Me.QuotaOng0.AcceptsReturn = True
        Me.QuotaOng0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.QuotaOng0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaOng0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaOng0.Location = New System.Drawing.Point(11, 64)
        Me.QuotaOng0.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaOng0.MaxLength = 30
        Me.QuotaOng0.Name = "QuotaOng0"
        Me.QuotaOng0.ReadOnly = True
        Me.QuotaOng0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaOng0.Size = New System.Drawing.Size(79, 20)
        Me.QuotaOng0.TabIndex = 110
        Me.QuotaOng0.TabStop = False
        Me.QuotaOng0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaPartners1
        '
        Me.QuotaPartners1.AcceptsReturn = True
        Me.QuotaPartners1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.QuotaPartners1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaPartners1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaPartners1.Location = New System.Drawing.Point(91, 87)
        Me.QuotaPartners1.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaPartners1.MaxLength = 30
        Me.QuotaPartners1.Name = "QuotaPartners1"
        Me.QuotaPartners1.ReadOnly = True
        Me.QuotaPartners1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaPartners1.Size = New System.Drawing.Size(79, 20)
        Me.QuotaPartners1.TabIndex = 109
        Me.QuotaPartners1.TabStop = False
        Me.QuotaPartners1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaOng1
        '
        Me.QuotaOng1.AcceptsReturn = True
        Me.QuotaOng1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.QuotaOng1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaOng1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaOng1.Location = New System.Drawing.Point(11, 87)
        Me.QuotaOng1.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaOng1.MaxLength = 30
        Me.QuotaOng1.Name = "QuotaOng1"
        Me.QuotaOng1.ReadOnly = True
        Me.QuotaOng1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaOng1.Size = New System.Drawing.Size(79, 20)
        Me.QuotaOng1.TabIndex = 108
        Me.QuotaOng1.TabStop = False
        Me.QuotaOng1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PQuotaOng
        '
        Me.PQuotaOng.AcceptsReturn = True
        Me.PQuotaOng.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PQuotaOng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PQuotaOng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PQuotaOng.Location = New System.Drawing.Point(24, 41)
        Me.PQuotaOng.Margin = New System.Windows.Forms.Padding(4)
        Me.PQuotaOng.MaxLength = 30
        Me.PQuotaOng.Name = "PQuotaOng"
        Me.PQuotaOng.ReadOnly = True
        Me.PQuotaOng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PQuotaOng.Size = New System.Drawing.Size(53, 20)
        Me.PQuotaOng.TabIndex = 107
        Me.PQuotaOng.TabStop = False
        Me.PQuotaOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PQuotaPartners
        '
        Me.PQuotaPartners.AcceptsReturn = True
        Me.PQuotaPartners.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PQuotaPartners.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PQuotaPartners.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PQuotaPartners.Location = New System.Drawing.Point(104, 39)
        Me.PQuotaPartners.Margin = New System.Windows.Forms.Padding(4)
        Me.PQuotaPartners.MaxLength = 30
        Me.PQuotaPartners.Name = "PQuotaPartners"
        Me.PQuotaPartners.ReadOnly = True
        Me.PQuotaPartners.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PQuotaPartners.Size = New System.Drawing.Size(53, 20)
        Me.PQuotaPartners.TabIndex = 106
        Me.PQuotaPartners.TabStop = False
        Me.PQuotaPartners.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Forfait1
        '
        Me.Forfait1.AcceptsReturn = True
        Me.Forfait1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Forfait1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Forfait1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Forfait1.Location = New System.Drawing.Point(171, 86)
        Me.Forfait1.Margin = New System.Windows.Forms.Padding(4)
        Me.Forfait1.MaxLength = 30
        Me.Forfait1.Name = "Forfait1"
        Me.Forfait1.ReadOnly = True
        Me.Forfait1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Forfait1.Size = New System.Drawing.Size(85, 20)
        Me.Forfait1.TabIndex = 105
        Me.Forfait1.TabStop = False
        Me.Forfait1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Forfait0
        '
        Me.Forfait0.AcceptsReturn = True
        Me.Forfait0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Forfait0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Forfait0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Forfait0.Location = New System.Drawing.Point(171, 63)
        Me.Forfait0.Margin = New System.Windows.Forms.Padding(4)
        Me.Forfait0.MaxLength = 30
        Me.Forfait0.Name = "Forfait0"
        Me.Forfait0.ReadOnly = True
        Me.Forfait0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Forfait0.Size = New System.Drawing.Size(85, 20)
        Me.Forfait0.TabIndex = 104
        Me.Forfait0.TabStop = False
        Me.Forfait0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PForfait
        '
        Me.PForfait.AcceptsReturn = True
        Me.PForfait.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PForfait.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PForfait.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PForfait.Location = New System.Drawing.Point(192, 39)
        Me.PForfait.Margin = New System.Windows.Forms.Padding(4)
        Me.PForfait.MaxLength = 30
        Me.PForfait.Name = "PForfait"
        Me.PForfait.ReadOnly = True
        Me.PForfait.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PForfait.Size = New System.Drawing.Size(43, 20)
        Me.PForfait.TabIndex = 103
        Me.PForfait.TabStop = False
        Me.PForfait.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(21, 20)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(58, 21)
        Me.Label34.TabIndex = 114
        Me.Label34.Text = "NGO %"
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(104, 20)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(53, 21)
        Me.Label33.TabIndex = 113
        Me.Label33.Text = "Others Prev. Per"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(178, 20)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(71, 21)
        Me.Label27.TabIndex = 112
        Me.Label27.Text = "Forfait %"
        '
        'AtDisposal
        '
        Me.AtDisposal.AcceptsReturn = True
        Me.AtDisposal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.AtDisposal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AtDisposal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AtDisposal.Location = New System.Drawing.Point(1211, 196)
        Me.AtDisposal.Margin = New System.Windows.Forms.Padding(4)
        Me.AtDisposal.MaxLength = 30
        Me.AtDisposal.Name = "AtDisposal"
        Me.AtDisposal.ReadOnly = True
        Me.AtDisposal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AtDisposal.Size = New System.Drawing.Size(95, 20)
        Me.AtDisposal.TabIndex = 100
        Me.AtDisposal.TabStop = False
        Me.AtDisposal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LoanSent
        '
        Me.LoanSent.AcceptsReturn = True
        Me.LoanSent.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LoanSent.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LoanSent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LoanSent.Location = New System.Drawing.Point(1211, 173)
        Me.LoanSent.Margin = New System.Windows.Forms.Padding(4)
        Me.LoanSent.MaxLength = 30
        Me.LoanSent.Name = "LoanSent"
        Me.LoanSent.ReadOnly = True
        Me.LoanSent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LoanSent.Size = New System.Drawing.Size(95, 20)
        Me.LoanSent.TabIndex = 98
        Me.LoanSent.TabStop = False
        Me.LoanSent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LoanRec
        '
        Me.LoanRec.AcceptsReturn = True
        Me.LoanRec.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LoanRec.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LoanRec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LoanRec.Location = New System.Drawing.Point(1211, 126)
        Me.LoanRec.Margin = New System.Windows.Forms.Padding(4)
        Me.LoanRec.MaxLength = 30
        Me.LoanRec.Name = "LoanRec"
        Me.LoanRec.ReadOnly = True
        Me.LoanRec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LoanRec.Size = New System.Drawing.Size(95, 20)
        Me.LoanRec.TabIndex = 96
        Me.LoanRec.TabStop = False
        Me.LoanRec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RimbAOng
        '
        Me.RimbAOng.AcceptsReturn = True
        Me.RimbAOng.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.RimbAOng.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RimbAOng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RimbAOng.Location = New System.Drawing.Point(1211, 149)
        Me.RimbAOng.Margin = New System.Windows.Forms.Padding(4)
        Me.RimbAOng.MaxLength = 30
        Me.RimbAOng.Name = "RimbAOng"
        Me.RimbAOng.ReadOnly = True
        Me.RimbAOng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RimbAOng.Size = New System.Drawing.Size(95, 20)
        Me.RimbAOng.TabIndex = 94
        Me.RimbAOng.TabStop = False
        Me.RimbAOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PercDone
        '
        Me.PercDone.AcceptsReturn = True
        Me.PercDone.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PercDone.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PercDone.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PercDone.Location = New System.Drawing.Point(892, 586)
        Me.PercDone.Margin = New System.Windows.Forms.Padding(4)
        Me.PercDone.MaxLength = 0
        Me.PercDone.Name = "PercDone"
        Me.PercDone.ReadOnly = True
        Me.PercDone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PercDone.Size = New System.Drawing.Size(102, 20)
        Me.PercDone.TabIndex = 93
        Me.PercDone.TabStop = False
        Me.PercDone.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PercDone.Visible = False
        '
        's_budgetapproved
        '
        Me.s_budgetapproved.AcceptsReturn = True
        Me.s_budgetapproved.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budgetapproved.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetapproved.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetapproved.Location = New System.Drawing.Point(587, 586)
        Me.s_budgetapproved.Margin = New System.Windows.Forms.Padding(4)
        Me.s_budgetapproved.MaxLength = 0
        Me.s_budgetapproved.Name = "s_budgetapproved"
        Me.s_budgetapproved.ReadOnly = True
        Me.s_budgetapproved.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetapproved.Size = New System.Drawing.Size(102, 20)
        Me.s_budgetapproved.TabIndex = 92
        Me.s_budgetapproved.TabStop = False
        Me.s_budgetapproved.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.s_budgetapproved.Visible = False
        '
        'S_contabilitàElegibile
        '
        Me.S_contabilitàElegibile.AcceptsReturn = True
        Me.S_contabilitàElegibile.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.S_contabilitàElegibile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_contabilitàElegibile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_contabilitàElegibile.Location = New System.Drawing.Point(689, 586)
        Me.S_contabilitàElegibile.Margin = New System.Windows.Forms.Padding(4)
        Me.S_contabilitàElegibile.MaxLength = 0
        Me.S_contabilitàElegibile.Name = "S_contabilitàElegibile"
        Me.S_contabilitàElegibile.ReadOnly = True
        Me.S_contabilitàElegibile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_contabilitàElegibile.Size = New System.Drawing.Size(102, 20)
        Me.S_contabilitàElegibile.TabIndex = 91
        Me.S_contabilitàElegibile.TabStop = False
        Me.S_contabilitàElegibile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.S_contabilitàElegibile.Visible = False
        '
        'S_Report
        '
        Me.S_Report.AcceptsReturn = True
        Me.S_Report.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.S_Report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_Report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_Report.Location = New System.Drawing.Point(791, 586)
        Me.S_Report.Margin = New System.Windows.Forms.Padding(4)
        Me.S_Report.MaxLength = 0
        Me.S_Report.Name = "S_Report"
        Me.S_Report.ReadOnly = True
        Me.S_Report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_Report.Size = New System.Drawing.Size(102, 20)
        Me.S_Report.TabIndex = 90
        Me.S_Report.TabStop = False
        Me.S_Report.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.S_Report.Visible = False
        '
        'InizioBK
        '
        Me.InizioBK.AcceptsReturn = True
        Me.InizioBK.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.InizioBK.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InizioBK.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InizioBK.Location = New System.Drawing.Point(0, 79)
        Me.InizioBK.Margin = New System.Windows.Forms.Padding(4)
        Me.InizioBK.MaxLength = 0
        Me.InizioBK.Name = "InizioBK"
        Me.InizioBK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InizioBK.Size = New System.Drawing.Size(96, 20)
        Me.InizioBK.TabIndex = 81
        Me.InizioBK.TabStop = False
        Me.InizioBK.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FineBk
        '
        Me.FineBk.AcceptsReturn = True
        Me.FineBk.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FineBk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FineBk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FineBk.Location = New System.Drawing.Point(97, 79)
        Me.FineBk.Margin = New System.Windows.Forms.Padding(4)
        Me.FineBk.MaxLength = 0
        Me.FineBk.Name = "FineBk"
        Me.FineBk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FineBk.Size = New System.Drawing.Size(96, 20)
        Me.FineBk.TabIndex = 80
        Me.FineBk.TabStop = False
        Me.FineBk.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Colonne
        '
        Me.Colonne.AcceptsReturn = True
        Me.Colonne.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Colonne.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Colonne.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Colonne.Location = New System.Drawing.Point(771, 79)
        Me.Colonne.Margin = New System.Windows.Forms.Padding(4)
        Me.Colonne.MaxLength = 0
        Me.Colonne.Name = "Colonne"
        Me.Colonne.ReadOnly = True
        Me.Colonne.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Colonne.Size = New System.Drawing.Size(40, 20)
        Me.Colonne.TabIndex = 74
        Me.Colonne.TabStop = False
        Me.Colonne.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Revisions
        '
        Me.Revisions.AcceptsReturn = True
        Me.Revisions.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Revisions.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Revisions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Revisions.Location = New System.Drawing.Point(902, 79)
        Me.Revisions.Margin = New System.Windows.Forms.Padding(4)
        Me.Revisions.MaxLength = 0
        Me.Revisions.Name = "Revisions"
        Me.Revisions.ReadOnly = True
        Me.Revisions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Revisions.Size = New System.Drawing.Size(40, 20)
        Me.Revisions.TabIndex = 73
        Me.Revisions.TabStop = False
        Me.Revisions.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Option51
        '
        Me.Option51.BackColor = System.Drawing.SystemColors.Control
        Me.Option51.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option51.Checked = True
        Me.Option51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option51.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Option51.Location = New System.Drawing.Point(456, 33)
        Me.Option51.Margin = New System.Windows.Forms.Padding(4)
        Me.Option51.Name = "Option51"
        Me.Option51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option51.Size = New System.Drawing.Size(172, 19)
        Me.Option51.TabIndex = 72
        Me.Option51.TabStop = True
        Me.Option51.Text = "Use Report Date"
        Me.Option51.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Option51.UseVisualStyleBackColor = False
        '
        'Option50
        '
        Me.Option50.BackColor = System.Drawing.SystemColors.Control
        Me.Option50.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option50.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Option50.Location = New System.Drawing.Point(642, 33)
        Me.Option50.Margin = New System.Windows.Forms.Padding(4)
        Me.Option50.Name = "Option50"
        Me.Option50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option50.Size = New System.Drawing.Size(183, 19)
        Me.Option50.TabIndex = 71
        Me.Option50.Text = "Use Summary Date"
        Me.Option50.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Option50.UseVisualStyleBackColor = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Check2.Location = New System.Drawing.Point(1043, 35)
        Me.Check2.Margin = New System.Windows.Forms.Padding(4)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(15, 15)
        Me.Check2.TabIndex = 70
        Me.Check2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Check2.UseVisualStyleBackColor = False
        Me.Check2.Visible = False
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
        Me.ComboLingua.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(53, 21)
        Me.ComboLingua.TabIndex = 51
        Me.ComboLingua.Text = "IT"
        '
        'ForLocoDaHQ
        '
        Me.ForLocoDaHQ.AcceptsReturn = True
        Me.ForLocoDaHQ.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ForLocoDaHQ.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ForLocoDaHQ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ForLocoDaHQ.Location = New System.Drawing.Point(1214, 434)
        Me.ForLocoDaHQ.Margin = New System.Windows.Forms.Padding(4)
        Me.ForLocoDaHQ.MaxLength = 30
        Me.ForLocoDaHQ.Name = "ForLocoDaHQ"
        Me.ForLocoDaHQ.ReadOnly = True
        Me.ForLocoDaHQ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ForLocoDaHQ.Size = New System.Drawing.Size(95, 20)
        Me.ForLocoDaHQ.TabIndex = 47
        Me.ForLocoDaHQ.TabStop = False
        Me.ForLocoDaHQ.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OngFornitoriLoco
        '
        Me.OngFornitoriLoco.AcceptsReturn = True
        Me.OngFornitoriLoco.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.OngFornitoriLoco.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OngFornitoriLoco.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OngFornitoriLoco.Location = New System.Drawing.Point(1214, 527)
        Me.OngFornitoriLoco.Margin = New System.Windows.Forms.Padding(4)
        Me.OngFornitoriLoco.MaxLength = 30
        Me.OngFornitoriLoco.Name = "OngFornitoriLoco"
        Me.OngFornitoriLoco.ReadOnly = True
        Me.OngFornitoriLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OngFornitoriLoco.Size = New System.Drawing.Size(95, 20)
        Me.OngFornitoriLoco.TabIndex = 45
        Me.OngFornitoriLoco.TabStop = False
        Me.OngFornitoriLoco.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DebitiFornitori
        '
        Me.DebitiFornitori.AcceptsReturn = True
        Me.DebitiFornitori.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DebitiFornitori.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DebitiFornitori.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DebitiFornitori.Location = New System.Drawing.Point(1214, 387)
        Me.DebitiFornitori.Margin = New System.Windows.Forms.Padding(4)
        Me.DebitiFornitori.MaxLength = 30
        Me.DebitiFornitori.Name = "DebitiFornitori"
        Me.DebitiFornitori.ReadOnly = True
        Me.DebitiFornitori.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DebitiFornitori.Size = New System.Drawing.Size(95, 20)
        Me.DebitiFornitori.TabIndex = 44
        Me.DebitiFornitori.TabStop = False
        Me.DebitiFornitori.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoCash
        '
        Me.SaldoCash.AcceptsReturn = True
        Me.SaldoCash.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoCash.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoCash.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoCash.Location = New System.Drawing.Point(1214, 504)
        Me.SaldoCash.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoCash.MaxLength = 30
        Me.SaldoCash.Name = "SaldoCash"
        Me.SaldoCash.ReadOnly = True
        Me.SaldoCash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoCash.Size = New System.Drawing.Size(95, 20)
        Me.SaldoCash.TabIndex = 43
        Me.SaldoCash.TabStop = False
        Me.SaldoCash.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FornitoriLoco
        '
        Me.FornitoriLoco.AcceptsReturn = True
        Me.FornitoriLoco.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FornitoriLoco.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FornitoriLoco.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FornitoriLoco.Location = New System.Drawing.Point(1214, 293)
        Me.FornitoriLoco.Margin = New System.Windows.Forms.Padding(4)
        Me.FornitoriLoco.MaxLength = 30
        Me.FornitoriLoco.Name = "FornitoriLoco"
        Me.FornitoriLoco.ReadOnly = True
        Me.FornitoriLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FornitoriLoco.Size = New System.Drawing.Size(95, 20)
        Me.FornitoriLoco.TabIndex = 42
        Me.FornitoriLoco.TabStop = False
        Me.FornitoriLoco.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BankBalance
        '
        Me.BankBalance.AcceptsReturn = True
        Me.BankBalance.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BankBalance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BankBalance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BankBalance.Location = New System.Drawing.Point(1214, 480)
        Me.BankBalance.Margin = New System.Windows.Forms.Padding(4)
        Me.BankBalance.MaxLength = 30
        Me.BankBalance.Name = "BankBalance"
        Me.BankBalance.ReadOnly = True
        Me.BankBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BankBalance.Size = New System.Drawing.Size(95, 20)
        Me.BankBalance.TabIndex = 41
        Me.BankBalance.TabStop = False
        Me.BankBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoRicevuti
        '
        Me.SaldoRicevuti.AcceptsReturn = True
        Me.SaldoRicevuti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoRicevuti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoRicevuti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoRicevuti.Location = New System.Drawing.Point(1214, 363)
        Me.SaldoRicevuti.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoRicevuti.MaxLength = 30
        Me.SaldoRicevuti.Name = "SaldoRicevuti"
        Me.SaldoRicevuti.ReadOnly = True
        Me.SaldoRicevuti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoRicevuti.Size = New System.Drawing.Size(95, 20)
        Me.SaldoRicevuti.TabIndex = 40
        Me.SaldoRicevuti.TabStop = False
        Me.SaldoRicevuti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ricevuto
        '
        Me.Ricevuto.AcceptsReturn = True
        Me.Ricevuto.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Ricevuto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ricevuto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ricevuto.Location = New System.Drawing.Point(1214, 246)
        Me.Ricevuto.Margin = New System.Windows.Forms.Padding(4)
        Me.Ricevuto.MaxLength = 30
        Me.Ricevuto.Name = "Ricevuto"
        Me.Ricevuto.ReadOnly = True
        Me.Ricevuto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ricevuto.Size = New System.Drawing.Size(95, 20)
        Me.Ricevuto.TabIndex = 39
        Me.Ricevuto.TabStop = False
        Me.Ricevuto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Speso
        '
        Me.Speso.AcceptsReturn = True
        Me.Speso.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Speso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Speso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Speso.Location = New System.Drawing.Point(1214, 270)
        Me.Speso.Margin = New System.Windows.Forms.Padding(4)
        Me.Speso.MaxLength = 30
        Me.Speso.Name = "Speso"
        Me.Speso.ReadOnly = True
        Me.Speso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Speso.Size = New System.Drawing.Size(95, 20)
        Me.Speso.TabIndex = 38
        Me.Speso.TabStop = False
        Me.Speso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ExpLoco
        '
        Me.ExpLoco.AcceptsReturn = True
        Me.ExpLoco.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpLoco.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExpLoco.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExpLoco.Location = New System.Drawing.Point(1214, 317)
        Me.ExpLoco.Margin = New System.Windows.Forms.Padding(4)
        Me.ExpLoco.MaxLength = 30
        Me.ExpLoco.Name = "ExpLoco"
        Me.ExpLoco.ReadOnly = True
        Me.ExpLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExpLoco.Size = New System.Drawing.Size(95, 20)
        Me.ExpLoco.TabIndex = 37
        Me.ExpLoco.TabStop = False
        Me.ExpLoco.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SafeBalance
        '
        Me.SafeBalance.AcceptsReturn = True
        Me.SafeBalance.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SafeBalance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SafeBalance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SafeBalance.Location = New System.Drawing.Point(1214, 457)
        Me.SafeBalance.Margin = New System.Windows.Forms.Padding(4)
        Me.SafeBalance.MaxLength = 30
        Me.SafeBalance.Name = "SafeBalance"
        Me.SafeBalance.ReadOnly = True
        Me.SafeBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SafeBalance.Size = New System.Drawing.Size(95, 20)
        Me.SafeBalance.TabIndex = 36
        Me.SafeBalance.TabStop = False
        Me.SafeBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoDisponibile
        '
        Me.SaldoDisponibile.AcceptsReturn = True
        Me.SaldoDisponibile.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoDisponibile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoDisponibile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoDisponibile.Location = New System.Drawing.Point(1214, 410)
        Me.SaldoDisponibile.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoDisponibile.MaxLength = 30
        Me.SaldoDisponibile.Name = "SaldoDisponibile"
        Me.SaldoDisponibile.ReadOnly = True
        Me.SaldoDisponibile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoDisponibile.Size = New System.Drawing.Size(95, 20)
        Me.SaldoDisponibile.TabIndex = 35
        Me.SaldoDisponibile.TabStop = False
        Me.SaldoDisponibile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Sent
        '
        Me.Sent.AcceptsReturn = True
        Me.Sent.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Sent.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Sent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sent.Location = New System.Drawing.Point(1061, 246)
        Me.Sent.Margin = New System.Windows.Forms.Padding(4)
        Me.Sent.MaxLength = 30
        Me.Sent.Name = "Sent"
        Me.Sent.ReadOnly = True
        Me.Sent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sent.Size = New System.Drawing.Size(145, 20)
        Me.Sent.TabIndex = 22
        Me.Sent.TabStop = False
        Me.Sent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Introiti
        '
        Me.Introiti.AcceptsReturn = True
        Me.Introiti.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Introiti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Introiti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Introiti.Location = New System.Drawing.Point(1211, 102)
        Me.Introiti.Margin = New System.Windows.Forms.Padding(4)
        Me.Introiti.MaxLength = 30
        Me.Introiti.Name = "Introiti"
        Me.Introiti.ReadOnly = True
        Me.Introiti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Introiti.Size = New System.Drawing.Size(95, 20)
        Me.Introiti.TabIndex = 21
        Me.Introiti.TabStop = False
        Me.Introiti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OngLocoCash
        '
        Me.OngLocoCash.AcceptsReturn = True
        Me.OngLocoCash.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OngLocoCash.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OngLocoCash.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OngLocoCash.Location = New System.Drawing.Point(360, 586)
        Me.OngLocoCash.Margin = New System.Windows.Forms.Padding(4)
        Me.OngLocoCash.MaxLength = 30
        Me.OngLocoCash.Name = "OngLocoCash"
        Me.OngLocoCash.ReadOnly = True
        Me.OngLocoCash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OngLocoCash.Size = New System.Drawing.Size(103, 20)
        Me.OngLocoCash.TabIndex = 20
        Me.OngLocoCash.TabStop = False
        Me.OngLocoCash.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OngLocoCash.Visible = False
        '
        's_budgetapproved1
        '
        Me.s_budgetapproved1.AcceptsReturn = True
        Me.s_budgetapproved1.BackColor = System.Drawing.Color.Red
        Me.s_budgetapproved1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetapproved1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetapproved1.Location = New System.Drawing.Point(630, 456)
        Me.s_budgetapproved1.Margin = New System.Windows.Forms.Padding(4)
        Me.s_budgetapproved1.MaxLength = 0
        Me.s_budgetapproved1.Name = "s_budgetapproved1"
        Me.s_budgetapproved1.ReadOnly = True
        Me.s_budgetapproved1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetapproved1.Size = New System.Drawing.Size(139, 20)
        Me.s_budgetapproved1.TabIndex = 18
        Me.s_budgetapproved1.TabStop = False
        Me.s_budgetapproved1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.s_budgetapproved1.Visible = False
        '
        'S_contabilità1
        '
        Me.S_contabilità1.AcceptsReturn = True
        Me.S_contabilità1.BackColor = System.Drawing.Color.Red
        Me.S_contabilità1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_contabilità1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_contabilità1.Location = New System.Drawing.Point(630, 455)
        Me.S_contabilità1.Margin = New System.Windows.Forms.Padding(4)
        Me.S_contabilità1.MaxLength = 0
        Me.S_contabilità1.Name = "S_contabilità1"
        Me.S_contabilità1.ReadOnly = True
        Me.S_contabilità1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_contabilità1.Size = New System.Drawing.Size(139, 20)
        Me.S_contabilità1.TabIndex = 17
        Me.S_contabilità1.TabStop = False
        Me.S_contabilità1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.S_contabilità1.Visible = False
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.Color.Red
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(1291, 0)
        Me.Text2.Margin = New System.Windows.Forms.Padding(4)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.ReadOnly = True
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(139, 20)
        Me.Text2.TabIndex = 16
        Me.Text2.TabStop = False
        Me.Text2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Text2.Visible = False
        '
        'DataImport
        '
        Me.DataImport.AcceptsReturn = True
        Me.DataImport.BackColor = System.Drawing.Color.White
        Me.DataImport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataImport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataImport.Location = New System.Drawing.Point(115, 586)
        Me.DataImport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataImport.MaxLength = 0
        Me.DataImport.Name = "DataImport"
        Me.DataImport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataImport.Size = New System.Drawing.Size(96, 20)
        Me.DataImport.TabIndex = 14
        Me.DataImport.TabStop = False
        Me.DataImport.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DataImport.Visible = False
        '
        'CheckA
        '
        Me.CheckA.BackColor = System.Drawing.SystemColors.Control
        Me.CheckA.Checked = True
        Me.CheckA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckA.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckA.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckA.Location = New System.Drawing.Point(1283, 35)
        Me.CheckA.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckA.Name = "CheckA"
        Me.CheckA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckA.Size = New System.Drawing.Size(15, 15)
        Me.CheckA.TabIndex = 11
        Me.CheckA.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckA.UseVisualStyleBackColor = False
        Me.CheckA.Visible = False
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(475, 79)
        Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(66, 20)
        Me.DataInizio.TabIndex = 1
        Me.DataInizio.TabStop = False
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(541, 79)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(66, 20)
        Me.DataFine.TabIndex = 2
        Me.DataFine.TabStop = False
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataClose
        '
        Me.DataClose.AcceptsReturn = True
        Me.DataClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataClose.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataClose.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataClose.Location = New System.Drawing.Point(292, 79)
        Me.DataClose.Margin = New System.Windows.Forms.Padding(4)
        Me.DataClose.MaxLength = 0
        Me.DataClose.Name = "DataClose"
        Me.DataClose.ReadOnly = True
        Me.DataClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataClose.Size = New System.Drawing.Size(96, 20)
        Me.DataClose.TabIndex = 9
        Me.DataClose.TabStop = False
        Me.DataClose.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataAvvio
        '
        Me.DataAvvio.AcceptsReturn = True
        Me.DataAvvio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataAvvio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataAvvio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataAvvio.Location = New System.Drawing.Point(195, 79)
        Me.DataAvvio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataAvvio.MaxLength = 0
        Me.DataAvvio.Name = "DataAvvio"
        Me.DataAvvio.ReadOnly = True
        Me.DataAvvio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataAvvio.Size = New System.Drawing.Size(96, 20)
        Me.DataAvvio.TabIndex = 8
        Me.DataAvvio.TabStop = False
        Me.DataAvvio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(85, 32)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(363, 21)
        Me.Combo1.TabIndex = 6
        Me.Combo1.TabStop = False
        Me.Combo1.Text = "Select"
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.DataGrid1.ColumnHeadersHeight = 45
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle22
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(1, 111)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle23.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle23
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
        Me.DataGrid1.Size = New System.Drawing.Size(1026, 448)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 0
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'DataGridCovers
        '
        Me.DataGridCovers.AllowUserToAddRows = False
        Me.DataGridCovers.AllowUserToDeleteRows = False
        Me.DataGridCovers.AllowUserToOrderColumns = True
        Me.DataGridCovers.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCovers.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridCovers.ColumnHeadersHeight = 29
        Me.DataGridCovers.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridCovers.Location = New System.Drawing.Point(10, 50)
        Me.DataGridCovers.Name = "DataGridCovers"
        Me.DataGridCovers.ReadOnly = True
        Me.DataGridCovers.RowHeadersWidth = 20
        Me.DataGridCovers.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCovers.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCovers.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridCovers.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCovers.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCovers.RowTemplate.Height = 18
        Me.DataGridCovers.RowTemplate.ReadOnly = True
        Me.DataGridCovers.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCovers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCovers.ShowCellErrors = False
        Me.DataGridCovers.ShowEditingIcon = False
        Me.DataGridCovers.ShowRowErrors = False
        Me.DataGridCovers.Size = New System.Drawing.Size(585, 196)
        Me.DataGridCovers.StandardTab = True
        Me.DataGridCovers.TabIndex = 37
        Me.DataGridCovers.TabStop = False
        Me.DataGridCovers.VirtualMode = True
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(736, 23)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(57, 17)
        Me.Label40.TabIndex = 35
        Me.Label40.Text = "Branch"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.Location = New System.Drawing.Point(926, 56)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(88, 20)
        Me.TextBox1.TabIndex = 32
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2.Location = New System.Drawing.Point(786, 56)
        Me.TextBox2.MaxLength = 0
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2.Size = New System.Drawing.Size(88, 20)
        Me.TextBox2.TabIndex = 31
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox2.Visible = False
        '
        'DataFinCover
        '
        Me.DataFinCover.AcceptsReturn = True
        Me.DataFinCover.BackColor = System.Drawing.SystemColors.Window
        Me.DataFinCover.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFinCover.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFinCover.Location = New System.Drawing.Point(649, 20)
        Me.DataFinCover.MaxLength = 0
        Me.DataFinCover.Name = "DataFinCover"
        Me.DataFinCover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFinCover.Size = New System.Drawing.Size(81, 20)
        Me.DataFinCover.TabIndex = 26
        '
        'DataInCover
        '
        Me.DataInCover.AcceptsReturn = True
        Me.DataInCover.BackColor = System.Drawing.SystemColors.Window
        Me.DataInCover.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInCover.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInCover.Location = New System.Drawing.Point(508, 20)
        Me.DataInCover.MaxLength = 0
        Me.DataInCover.Name = "DataInCover"
        Me.DataInCover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInCover.Size = New System.Drawing.Size(85, 20)
        Me.DataInCover.TabIndex = 25
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(459, 23)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(41, 17)
        Me.Label38.TabIndex = 34
        Me.Label38.Text = "From"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(601, 23)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(32, 17)
        Me.Label39.TabIndex = 33
        Me.Label39.Text = "To"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(878, 59)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(49, 17)
        Me.Label41.TabIndex = 28
        Me.Label41.Text = "End"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label41.Visible = False
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(734, 59)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(49, 17)
        Me.Label42.TabIndex = 27
        Me.Label42.Text = "Start"
        Me.Label42.Visible = False
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(799, 19)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(217, 21)
        Me.DCSede.TabIndex = 2
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(10, 19)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(442, 21)
        Me.DCBItem.TabIndex = 1
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(604, 181)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(129, 65)
        Me.Command1.TabIndex = 36
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Option4
        '
        Me.Option4.BackColor = System.Drawing.SystemColors.Control
        Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option4.Location = New System.Drawing.Point(748, 136)
        Me.Option4.Margin = New System.Windows.Forms.Padding(4)
        Me.Option4.Name = "Option4"
        Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option4.Size = New System.Drawing.Size(267, 20)
        Me.Option4.TabIndex = 62
        Me.Option4.TabStop = True
        Me.Option4.Text = "OER"
        Me.Option4.UseVisualStyleBackColor = False
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.SystemColors.Control
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option2.Location = New System.Drawing.Point(748, 114)
        Me.Option2.Margin = New System.Windows.Forms.Padding(4)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(267, 20)
        Me.Option2.TabIndex = 60
        Me.Option2.TabStop = True
        Me.Option2.Text = "Average InforEuro"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.SystemColors.Control
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option1.Location = New System.Drawing.Point(748, 91)
        Me.Option1.Margin = New System.Windows.Forms.Padding(4)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(267, 20)
        Me.Option1.TabIndex = 59
        Me.Option1.TabStop = True
        Me.Option1.Text = "InforEuro"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle24
        Me.DataGrid2.ColumnHeadersHeight = 29
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle25
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(467, 32)
        Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle26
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
        Me.DataGrid2.Size = New System.Drawing.Size(273, 200)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 65
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 247)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1009, 10)
        Me.ProgressBar1.TabIndex = 66
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(9, 237)
        Me.ProgressBar2.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar2.Maximum = 10000
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(1009, 10)
        Me.ProgressBar2.TabIndex = 67
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(460, 8)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(498, 21)
        Me.Label28.TabIndex = 69
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(616, 79)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(73, 21)
        Me.DCValute.TabIndex = 3
        '
        'DCInterim
        '
        Me.DCInterim.FormattingEnabled = True
        Me.DCInterim.Location = New System.Drawing.Point(388, 79)
        Me.DCInterim.Margin = New System.Windows.Forms.Padding(4)
        Me.DCInterim.Name = "DCInterim"
        Me.DCInterim.Size = New System.Drawing.Size(87, 21)
        Me.DCInterim.TabIndex = 0
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(1041, 341)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(179, 21)
        Me.Label37.TabIndex = 125
        Me.Label37.Text = "Other Payables"
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(1041, 552)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(179, 21)
        Me.Label35.TabIndex = 123
        Me.Label35.Text = "Reimb received at HQ"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(1050, 197)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(156, 21)
        Me.Label19.TabIndex = 101
        Me.Label19.Text = "Balance at disposal"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(1041, 174)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(179, 21)
        Me.Label13.TabIndex = 99
        Me.Label13.Text = "Loan to Project"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(1041, 127)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(179, 21)
        Me.Label15.TabIndex = 97
        Me.Label15.Text = "Loans Received"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(1041, 150)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(179, 21)
        Me.Label14.TabIndex = 95
        Me.Label14.Text = "Reimbursement to Ong  *"
        '
        'DatafinetransEtichetta
        '
        Me.DatafinetransEtichetta.AutoSize = True
        Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatafinetransEtichetta.Location = New System.Drawing.Point(417, 63)
        Me.DatafinetransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
        Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatafinetransEtichetta.Size = New System.Drawing.Size(28, 13)
        Me.DatafinetransEtichetta.TabIndex = 84
        Me.DatafinetransEtichetta.Text = "Until"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(0, 63)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(193, 13)
        Me.Label32.TabIndex = 82
        Me.Label32.Text = "Book-Keeping between"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(628, 63)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(49, 13)
        Me.Label31.TabIndex = 79
        Me.Label31.Text = "Currency"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(708, 83)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(55, 13)
        Me.Label30.TabIndex = 78
        Me.Label30.Text = "Nr. Interim"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Etichetta29
        '
        Me.Etichetta29.AutoSize = True
        Me.Etichetta29.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta29.Location = New System.Drawing.Point(819, 83)
        Me.Etichetta29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Etichetta29.Name = "Etichetta29"
        Me.Etichetta29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta29.Size = New System.Drawing.Size(69, 13)
        Me.Etichetta29.TabIndex = 77
        Me.Etichetta29.Text = "Amendement"
        Me.Etichetta29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label29.Location = New System.Drawing.Point(844, 35)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(183, 15)
        Me.Label29.TabIndex = 76
        Me.Label29.Text = "Use Doc. Date"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label29.Visible = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(1041, 482)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(179, 21)
        Me.Label9.TabIndex = 50
        Me.Label9.Text = "Bank Balance"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(1041, 458)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(179, 21)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Cash Balance *"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(1041, 82)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(275, 21)
        Me.Label25.TabIndex = 48
        Me.Label25.Text = "F6 to watch at detailles"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(1214, 226)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(96, 21)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Received *"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(1041, 435)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(179, 21)
        Me.Label24.TabIndex = 34
        Me.Label24.Text = "Loco paid by HQ *"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(1061, 411)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(136, 21)
        Me.Label23.TabIndex = 33
        Me.Label23.Text = "Balance at disposal"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(1041, 318)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(179, 21)
        Me.Label22.TabIndex = 32
        Me.Label22.Text = "Expat Paid on Field    *"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(1041, 271)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(179, 21)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Cash Expenditures"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(1093, 365)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(104, 21)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Balance"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(1071, 226)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(104, 21)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "Sent *"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(1041, 104)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(179, 21)
        Me.Label17.TabIndex = 28
        Me.Label17.Text = "Installments"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(1093, 505)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(104, 21)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Liquidity"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(1041, 388)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(179, 21)
        Me.Label18.TabIndex = 26
        Me.Label18.Text = "Due to .Local S.    *"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(235, 586)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(125, 20)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "NGO Field Cash"
        Me.Label1.Visible = False
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(1041, 294)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(179, 21)
        Me.Label20.TabIndex = 24
        Me.Label20.Text = "Suppliers Paid on Field *"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(1041, 528)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(179, 21)
        Me.Label21.TabIndex = 23
        Me.Label21.Text = "NGO diversions *"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(7, 586)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(100, 20)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "Data Import BK"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label16.Visible = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label11.Location = New System.Drawing.Point(1083, 33)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(215, 19)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Exclude Closures"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label11.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(195, 63)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(204, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Date eleggibilit� oneri"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(475, 63)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(132, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "From         until"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(3, 34)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(76, 21)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Project"
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-388, 0)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(2092, 31)
        Me.Label36.TabIndex = 4
        Me.Label36.Text = "Report "
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGrid3
        '
        Me.DataGrid3.AllowUserToAddRows = False
        Me.DataGrid3.AllowUserToDeleteRows = False
        Me.DataGrid3.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid3.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid3.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.DataGrid3.ColumnHeadersHeight = 45
        Me.DataGrid3.ColumnHeadersVisible = False
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle28.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle28.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle28.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle28.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid3.DefaultCellStyle = DataGridViewCellStyle28
        Me.DataGrid3.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid3.Location = New System.Drawing.Point(1, 557)
        Me.DataGrid3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid3.MultiSelect = False
        Me.DataGrid3.Name = "DataGrid3"
        Me.DataGrid3.ReadOnly = True
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowHeadersDefaultCellStyle = DataGridViewCellStyle29
        Me.DataGrid3.RowHeadersVisible = False
        Me.DataGrid3.RowHeadersWidth = 20
        Me.DataGrid3.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid3.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid3.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid3.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid3.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowTemplate.Height = 16
        Me.DataGrid3.RowTemplate.ReadOnly = True
        Me.DataGrid3.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataGrid3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGrid3.ShowCellErrors = False
        Me.DataGrid3.ShowEditingIcon = False
        Me.DataGrid3.ShowRowErrors = False
        Me.DataGrid3.Size = New System.Drawing.Size(1026, 25)
        Me.DataGrid3.StandardTab = True
        Me.DataGrid3.TabIndex = 128
        Me.DataGrid3.TabStop = False
        Me.DataGrid3.VirtualMode = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(1, 615)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1035, 293)
        Me.TabControl1.TabIndex = 129
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Command40)
        Me.TabPage3.Controls.Add(Me.DataGrid2)
        Me.TabPage3.Controls.Add(Me.Button6)
        Me.TabPage3.Controls.Add(Me.Option1)
        Me.TabPage3.Controls.Add(Me.Button7)
        Me.TabPage3.Controls.Add(Me.Option4)
        Me.TabPage3.Controls.Add(Me.Command36)
        Me.TabPage3.Controls.Add(Me.Command24)
        Me.TabPage3.Controls.Add(Me.ProgressBar1)
        Me.TabPage3.Controls.Add(Me.ProgressBar2)
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.Option2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1027, 267)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Data - Apply rates"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Command40
        '
        Me.Command40.BackColor = System.Drawing.SystemColors.Control
        Me.Command40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command40.Image = CType(resources.GetObject("Command40.Image"), System.Drawing.Image)
        Me.Command40.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command40.Location = New System.Drawing.Point(235, 32)
        Me.Command40.Margin = New System.Windows.Forms.Padding(4)
        Me.Command40.Name = "Command40"
        Me.Command40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command40.Size = New System.Drawing.Size(213, 60)
        Me.Command40.TabIndex = 134
        Me.Command40.Text = "Summary"
        Me.Command40.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command40.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.Control
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button6.Location = New System.Drawing.Point(235, 92)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button6.Size = New System.Drawing.Size(213, 60)
        Me.Button6.TabIndex = 133
        Me.Button6.Text = "Import PN"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.SystemColors.Control
        Me.Button7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button7.Location = New System.Drawing.Point(235, 153)
        Me.Button7.Margin = New System.Windows.Forms.Padding(4)
        Me.Button7.Name = "Button7"
        Me.Button7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button7.Size = New System.Drawing.Size(213, 60)
        Me.Button7.TabIndex = 132
        Me.Button7.Text = "Recalculate"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Command36
        '
        Me.Command36.BackColor = System.Drawing.SystemColors.Control
        Me.Command36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command36.Image = CType(resources.GetObject("Command36.Image"), System.Drawing.Image)
        Me.Command36.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command36.Location = New System.Drawing.Point(11, 32)
        Me.Command36.Margin = New System.Windows.Forms.Padding(4)
        Me.Command36.Name = "Command36"
        Me.Command36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command36.Size = New System.Drawing.Size(213, 60)
        Me.Command36.TabIndex = 131
        Me.Command36.Text = "Initialize"
        Me.Command36.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command36.UseVisualStyleBackColor = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(11, 92)
        Me.Command24.Margin = New System.Windows.Forms.Padding(4)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(213, 60)
        Me.Command24.TabIndex = 130
        Me.Command24.Text = "Import Account"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command24.UseVisualStyleBackColor = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Button5)
        Me.TabPage4.Controls.Add(Me.Command22)
        Me.TabPage4.Controls.Add(Me.Button4)
        Me.TabPage4.Controls.Add(Me.CommandEco)
        Me.TabPage4.Controls.Add(Me.Button3)
        Me.TabPage4.Controls.Add(Me.Command41)
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Command39)
        Me.TabPage4.Controls.Add(Me.CommandFin)
        Me.TabPage4.Controls.Add(Me.Command27)
        Me.TabPage4.Controls.Add(Me.Button1)
        Me.TabPage4.Controls.Add(Me.Command46)
        Me.TabPage4.Controls.Add(Me.Command38)
        Me.TabPage4.Controls.Add(Me.Command37)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1027, 267)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Check and Report"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button5.Location = New System.Drawing.Point(815, 72)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button5.Size = New System.Drawing.Size(151, 65)
        Me.Button5.TabIndex = 93
        Me.Button5.TabStop = False
        Me.Button5.Text = "Assets"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Command22
        '
        Me.Command22.BackColor = System.Drawing.SystemColors.Control
        Me.Command22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command22.Image = CType(resources.GetObject("Command22.Image"), System.Drawing.Image)
        Me.Command22.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command22.Location = New System.Drawing.Point(60, 7)
        Me.Command22.Margin = New System.Windows.Forms.Padding(4)
        Me.Command22.Name = "Command22"
        Me.Command22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command22.Size = New System.Drawing.Size(151, 65)
        Me.Command22.TabIndex = 64
        Me.Command22.Text = "Bookkeeping"
        Me.Command22.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command22.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button4.Location = New System.Drawing.Point(664, 72)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(151, 65)
        Me.Button4.TabIndex = 92
        Me.Button4.TabStop = False
        Me.Button4.Text = "MEP"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'CommandEco
        '
        Me.CommandEco.BackColor = System.Drawing.SystemColors.Control
        Me.CommandEco.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandEco.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandEco.Image = CType(resources.GetObject("CommandEco.Image"), System.Drawing.Image)
        Me.CommandEco.Location = New System.Drawing.Point(815, 7)
        Me.CommandEco.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandEco.Name = "CommandEco"
        Me.CommandEco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandEco.Size = New System.Drawing.Size(151, 65)
        Me.CommandEco.TabIndex = 13
        Me.CommandEco.Text = "Eco"
        Me.CommandEco.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandEco.UseVisualStyleBackColor = False
        Me.CommandEco.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(513, 72)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(151, 65)
        Me.Button3.TabIndex = 91
        Me.Button3.TabStop = False
        Me.Button3.Text = "Journal"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Command41
        '
        Me.Command41.BackColor = System.Drawing.SystemColors.Control
        Me.Command41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command41.Image = CType(resources.GetObject("Command41.Image"), System.Drawing.Image)
        Me.Command41.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command41.Location = New System.Drawing.Point(815, 137)
        Me.Command41.Margin = New System.Windows.Forms.Padding(4)
        Me.Command41.Name = "Command41"
        Me.Command41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command41.Size = New System.Drawing.Size(151, 65)
        Me.Command41.TabIndex = 88
        Me.Command41.Text = "Change difference"
        Me.Command41.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command41.UseVisualStyleBackColor = False
        Me.Command41.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button2.Location = New System.Drawing.Point(362, 72)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(151, 65)
        Me.Button2.TabIndex = 90
        Me.Button2.TabStop = False
        Me.Button2.Text = "List Of Expenditures"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Command39
        '
        Me.Command39.BackColor = System.Drawing.SystemColors.Control
        Me.Command39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command39.Image = CType(resources.GetObject("Command39.Image"), System.Drawing.Image)
        Me.Command39.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command39.Location = New System.Drawing.Point(60, 137)
        Me.Command39.Margin = New System.Windows.Forms.Padding(4)
        Me.Command39.Name = "Command39"
        Me.Command39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command39.Size = New System.Drawing.Size(151, 65)
        Me.Command39.TabIndex = 87
        Me.Command39.Text = "Analysis"
        Me.Command39.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command39.UseVisualStyleBackColor = False
        '
        'CommandFin
        '
        Me.CommandFin.BackColor = System.Drawing.SystemColors.Control
        Me.CommandFin.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandFin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandFin.Image = CType(resources.GetObject("CommandFin.Image"), System.Drawing.Image)
        Me.CommandFin.Location = New System.Drawing.Point(664, 7)
        Me.CommandFin.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandFin.Name = "CommandFin"
        Me.CommandFin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandFin.Size = New System.Drawing.Size(151, 65)
        Me.CommandFin.TabIndex = 115
        Me.CommandFin.Text = "Fin"
        Me.CommandFin.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandFin.UseVisualStyleBackColor = False
        Me.CommandFin.Visible = False
        '
        'Command27
        '
        Me.Command27.BackColor = System.Drawing.SystemColors.Control
        Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command27.Image = CType(resources.GetObject("Command27.Image"), System.Drawing.Image)
        Me.Command27.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command27.Location = New System.Drawing.Point(513, 7)
        Me.Command27.Margin = New System.Windows.Forms.Padding(4)
        Me.Command27.Name = "Command27"
        Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command27.Size = New System.Drawing.Size(151, 65)
        Me.Command27.TabIndex = 86
        Me.Command27.Text = "Reports"
        Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command27.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(211, 72)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(151, 65)
        Me.Button1.TabIndex = 89
        Me.Button1.TabStop = False
        Me.Button1.Text = "Budget"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Command46
        '
        Me.Command46.BackColor = System.Drawing.SystemColors.Control
        Me.Command46.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command46.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command46.Image = CType(resources.GetObject("Command46.Image"), System.Drawing.Image)
        Me.Command46.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command46.Location = New System.Drawing.Point(60, 72)
        Me.Command46.Margin = New System.Windows.Forms.Padding(4)
        Me.Command46.Name = "Command46"
        Me.Command46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command46.Size = New System.Drawing.Size(151, 65)
        Me.Command46.TabIndex = 85
        Me.Command46.TabStop = False
        Me.Command46.Text = "Std. Template"
        Me.Command46.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command46.UseVisualStyleBackColor = False
        '
        'Command38
        '
        Me.Command38.BackColor = System.Drawing.SystemColors.Control
        Me.Command38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command38.Image = CType(resources.GetObject("Command38.Image"), System.Drawing.Image)
        Me.Command38.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command38.Location = New System.Drawing.Point(211, 7)
        Me.Command38.Margin = New System.Windows.Forms.Padding(4)
        Me.Command38.Name = "Command38"
        Me.Command38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command38.Size = New System.Drawing.Size(151, 65)
        Me.Command38.TabIndex = 55
        Me.Command38.Text = "Out of Range"
        Me.Command38.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command38.UseVisualStyleBackColor = False
        '
        'Command37
        '
        Me.Command37.BackColor = System.Drawing.SystemColors.Control
        Me.Command37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command37.Image = CType(resources.GetObject("Command37.Image"), System.Drawing.Image)
        Me.Command37.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command37.Location = New System.Drawing.Point(362, 7)
        Me.Command37.Margin = New System.Windows.Forms.Padding(4)
        Me.Command37.Name = "Command37"
        Me.Command37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command37.Size = New System.Drawing.Size(151, 65)
        Me.Command37.TabIndex = 56
        Me.Command37.Text = "Lock Records"
        Me.Command37.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command37.UseVisualStyleBackColor = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.DataGridCovers)
        Me.TabPage5.Controls.Add(Me.Label40)
        Me.TabPage5.Controls.Add(Me.Command1)
        Me.TabPage5.Controls.Add(Me.TextBox1)
        Me.TabPage5.Controls.Add(Me.DCBItem)
        Me.TabPage5.Controls.Add(Me.TextBox2)
        Me.TabPage5.Controls.Add(Me.DCSede)
        Me.TabPage5.Controls.Add(Me.DataFinCover)
        Me.TabPage5.Controls.Add(Me.Label42)
        Me.TabPage5.Controls.Add(Me.DataInCover)
        Me.TabPage5.Controls.Add(Me.Label41)
        Me.TabPage5.Controls.Add(Me.Label38)
        Me.TabPage5.Controls.Add(Me.Label39)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1027, 267)
        Me.TabPage5.TabIndex = 2
        Me.TabPage5.Text = "Covers"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'CommandClose
        '
        Me.CommandClose.BackColor = System.Drawing.SystemColors.Control
        Me.CommandClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandClose.Image = CType(resources.GetObject("CommandClose.Image"), System.Drawing.Image)
        Me.CommandClose.Location = New System.Drawing.Point(1149, 817)
        Me.CommandClose.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandClose.Name = "CommandClose"
        Me.CommandClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandClose.Size = New System.Drawing.Size(161, 70)
        Me.CommandClose.TabIndex = 3
        Me.CommandClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandClose.UseVisualStyleBackColor = False
        '
        'Gestione_BudgetReportAndSALExtra
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1316, 916)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.DataGrid3)
        Me.Controls.Add(Me.AltriDebiti)
        Me.Controls.Add(Me.RimbRicevuti)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.AtDisposal)
        Me.Controls.Add(Me.LoanSent)
        Me.Controls.Add(Me.LoanRec)
        Me.Controls.Add(Me.RimbAOng)
        Me.Controls.Add(Me.PercDone)
        Me.Controls.Add(Me.s_budgetapproved)
        Me.Controls.Add(Me.S_contabilitàElegibile)
        Me.Controls.Add(Me.S_Report)
        Me.Controls.Add(Me.InizioBK)
        Me.Controls.Add(Me.FineBk)
        Me.Controls.Add(Me.Colonne)
        Me.Controls.Add(Me.Revisions)
        Me.Controls.Add(Me.Option51)
        Me.Controls.Add(Me.Option50)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.ForLocoDaHQ)
        Me.Controls.Add(Me.OngFornitoriLoco)
        Me.Controls.Add(Me.DebitiFornitori)
        Me.Controls.Add(Me.SaldoCash)
        Me.Controls.Add(Me.FornitoriLoco)
        Me.Controls.Add(Me.BankBalance)
        Me.Controls.Add(Me.SaldoRicevuti)
        Me.Controls.Add(Me.Ricevuto)
        Me.Controls.Add(Me.Speso)
        Me.Controls.Add(Me.ExpLoco)
        Me.Controls.Add(Me.SafeBalance)
        Me.Controls.Add(Me.SaldoDisponibile)
        Me.Controls.Add(Me.Sent)
        Me.Controls.Add(Me.Introiti)
        Me.Controls.Add(Me.OngLocoCash)
        Me.Controls.Add(Me.s_budgetapproved1)
        Me.Controls.Add(Me.S_contabilità1)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.DataImport)
        Me.Controls.Add(Me.CheckA)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataClose)
        Me.Controls.Add(Me.DataAvvio)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.CommandClose)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.DCInterim)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.DatafinetransEtichetta)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Etichetta29)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label36)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Gestione_BudgetReportAndSALExtra"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RiepilogoProgetto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCovers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tassi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
