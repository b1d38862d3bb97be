Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PagamentiEmissione3))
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CheckEstero = New System.Windows.Forms.CheckBox()
        Me.ImportoEmissione = New System.Windows.Forms.TextBox()
        Me.DCBanca = New System.Windows.Forms.ComboBox()
        Me.lblLabels1 = New System.Windows.Forms.Label()
        Me.lblLabels2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CCorr = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NomeB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IbanSwift = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.lblLabels0 = New System.Windows.Forms.Label()
        Me.Banca = New System.Windows.Forms.TextBox()
        Me.Intestatario = New System.Windows.Forms.TextBox()
        Me.IBAN = New System.Windows.Forms.TextBox()
        Me.SWIFT = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Sportello = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.CCorrente = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Badge = New System.Windows.Forms.TextBox()
        Me.p_iva = New System.Windows.Forms.TextBox()
        Me.Codice_fiscale = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.statooprovincia = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Cap = New System.Windows.Forms.TextBox()
        Me.Indirizzo = New System.Windows.Forms.TextBox()
        Me.NomeSocietà = New System.Windows.Forms.TextBox()
        Me.DataTipoAnagr = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.RitenutaFiscale = New System.Windows.Forms.TextBox()
        Me.DataFattura = New System.Windows.Forms.TextBox()
        Me.NumeroFattura = New System.Windows.Forms.TextBox()
        Me.DcValute = New System.Windows.Forms.ComboBox()
        Me.DcContatti = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Valuta = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DcBitemRF = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Importo = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.C_CBI = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.C_SIA = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.MioBic = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.CheckSepa = New System.Windows.Forms.CheckBox()
        Me.CheckEuro = New System.Windows.Forms.CheckBox()
        Me.ImportoEmissioneBanca = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.DataGrid3 = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.DataGridCVS = New System.Windows.Forms.DataGridView()
        Me.ImportoVal = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridCVS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.SystemColors.Control
        Me.Label56.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label56.Location = New System.Drawing.Point(21, 169)
        Me.Label56.Name = "Label56"
        Me.Label56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label56.Size = New System.Drawing.Size(104, 15)
        Me.Label56.TabIndex = 197
        Me.Label56.Text = "B.Line F7-F8-F9"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label56, "Debit = Dare")
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(21, 392)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(201, 15)
        Me.Label20.TabIndex = 203
        Me.Label20.Text = "B.Line Withholding Tax"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label20, "Debit = Dare")
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1354, 360)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(89, 50)
        Me.Command4.TabIndex = 2
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(1231, 360)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(89, 50)
        Me.Command2.TabIndex = 14
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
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
        Me.Label21.Size = New System.Drawing.Size(1531, 29)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Submit Payslips payment"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckEstero
        '
        Me.CheckEstero.Enabled = False
        Me.CheckEstero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckEstero.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckEstero.Location = New System.Drawing.Point(290, 6)
        Me.CheckEstero.Name = "CheckEstero"
        Me.CheckEstero.Size = New System.Drawing.Size(115, 15)
        Me.CheckEstero.TabIndex = 19
        Me.CheckEstero.Text = "Int.Payment"
        Me.CheckEstero.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckEstero.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CheckEstero.UseVisualStyleBackColor = True
        '
        'ImportoEmissione
        '
        Me.ImportoEmissione.AcceptsReturn = True
        Me.ImportoEmissione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoEmissione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoEmissione.Location = New System.Drawing.Point(1120, 390)
        Me.ImportoEmissione.MaxLength = 0
        Me.ImportoEmissione.Name = "ImportoEmissione"
        Me.ImportoEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoEmissione.Size = New System.Drawing.Size(105, 20)
        Me.ImportoEmissione.TabIndex = 16
        Me.ImportoEmissione.TabStop = False
        Me.ImportoEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCBanca
        '
        Me.DCBanca.FormattingEnabled = True
        Me.DCBanca.Location = New System.Drawing.Point(103, 27)
        Me.DCBanca.Name = "DCBanca"
        Me.DCBanca.Size = New System.Drawing.Size(498, 21)
        Me.DCBanca.TabIndex = 0
        '
        'lblLabels1
        '
        Me.lblLabels1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLabels1.Location = New System.Drawing.Point(10, 32)
        Me.lblLabels1.Name = "lblLabels1"
        Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels1.Size = New System.Drawing.Size(60, 15)
        Me.lblLabels1.TabIndex = 18
        Me.lblLabels1.Text = "Account"
        '
        'lblLabels2
        '
        Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels2.Location = New System.Drawing.Point(1120, 375)
        Me.lblLabels2.Name = "lblLabels2"
        Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels2.Size = New System.Drawing.Size(105, 15)
        Me.lblLabels2.TabIndex = 15
        Me.lblLabels2.Text = "Amount of Payments"
        Me.lblLabels2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(530, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(93, 15)
        Me.Label3.TabIndex = 109
        Me.Label3.Text = "Account Nr."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CCorr
        '
        Me.CCorr.AcceptsReturn = True
        Me.CCorr.BackColor = System.Drawing.Color.White
        Me.CCorr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CCorr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CCorr.Location = New System.Drawing.Point(629, 50)
        Me.CCorr.MaxLength = 12
        Me.CCorr.Name = "CCorr"
        Me.CCorr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CCorr.Size = New System.Drawing.Size(176, 20)
        Me.CCorr.TabIndex = 2
        Me.CCorr.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(10, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(93, 15)
        Me.Label2.TabIndex = 108
        Me.Label2.Text = "Bank Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NomeB
        '
        Me.NomeB.AcceptsReturn = True
        Me.NomeB.BackColor = System.Drawing.Color.White
        Me.NomeB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeB.Location = New System.Drawing.Point(103, 50)
        Me.NomeB.MaxLength = 100
        Me.NomeB.Name = "NomeB"
        Me.NomeB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeB.Size = New System.Drawing.Size(421, 20)
        Me.NomeB.TabIndex = 3
        Me.NomeB.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(601, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(93, 15)
        Me.Label1.TabIndex = 107
        Me.Label1.Text = "IBAN"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IbanSwift
        '
        Me.IbanSwift.AcceptsReturn = True
        Me.IbanSwift.BackColor = System.Drawing.Color.White
        Me.IbanSwift.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IbanSwift.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IbanSwift.Location = New System.Drawing.Point(694, 27)
        Me.IbanSwift.MaxLength = 27
        Me.IbanSwift.Name = "IbanSwift"
        Me.IbanSwift.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IbanSwift.Size = New System.Drawing.Size(302, 20)
        Me.IbanSwift.TabIndex = 1
        Me.IbanSwift.TabStop = False
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2.Location = New System.Drawing.Point(143, 127)
        Me.TextBox2.MaxLength = 50
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2.Size = New System.Drawing.Size(77, 20)
        Me.TextBox2.TabIndex = 1
        Me.TextBox2.TabStop = False
        '
        'lblLabels0
        '
        Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels0.Location = New System.Drawing.Point(21, 130)
        Me.lblLabels0.Name = "lblLabels0"
        Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels0.Size = New System.Drawing.Size(122, 15)
        Me.lblLabels0.TabIndex = 110
        Me.lblLabels0.Text = "Date of Submission"
        Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Banca
        '
        Me.Banca.AcceptsReturn = True
        Me.Banca.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Banca.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Banca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Banca.Location = New System.Drawing.Point(101, 92)
        Me.Banca.MaxLength = 100
        Me.Banca.Name = "Banca"
        Me.Banca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Banca.Size = New System.Drawing.Size(541, 20)
        Me.Banca.TabIndex = 7
        '
        'Intestatario
        '
        Me.Intestatario.AcceptsReturn = True
        Me.Intestatario.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Intestatario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Intestatario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Intestatario.Location = New System.Drawing.Point(97, 118)
        Me.Intestatario.MaxLength = 50
        Me.Intestatario.Name = "Intestatario"
        Me.Intestatario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Intestatario.Size = New System.Drawing.Size(330, 20)
        Me.Intestatario.TabIndex = 8
        '
        'IBAN
        '
        Me.IBAN.AcceptsReturn = True
        Me.IBAN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.IBAN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IBAN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IBAN.Location = New System.Drawing.Point(476, 118)
        Me.IBAN.MaxLength = 34
        Me.IBAN.Name = "IBAN"
        Me.IBAN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IBAN.Size = New System.Drawing.Size(204, 20)
        Me.IBAN.TabIndex = 9
        '
        'SWIFT
        '
        Me.SWIFT.AcceptsReturn = True
        Me.SWIFT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SWIFT.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SWIFT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SWIFT.Location = New System.Drawing.Point(729, 118)
        Me.SWIFT.MaxLength = 12
        Me.SWIFT.Name = "SWIFT"
        Me.SWIFT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SWIFT.Size = New System.Drawing.Size(183, 20)
        Me.SWIFT.TabIndex = 10
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Sportello)
        Me.Frame1.Controls.Add(Me.Label37)
        Me.Frame1.Controls.Add(Me.CCorrente)
        Me.Frame1.Controls.Add(Me.Label30)
        Me.Frame1.Controls.Add(Me.Badge)
        Me.Frame1.Controls.Add(Me.Banca)
        Me.Frame1.Controls.Add(Me.Intestatario)
        Me.Frame1.Controls.Add(Me.IBAN)
        Me.Frame1.Controls.Add(Me.SWIFT)
        Me.Frame1.Controls.Add(Me.p_iva)
        Me.Frame1.Controls.Add(Me.Codice_fiscale)
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.statooprovincia)
        Me.Frame1.Controls.Add(Me.DataCombo1)
        Me.Frame1.Controls.Add(Me.Cap)
        Me.Frame1.Controls.Add(Me.Indirizzo)
        Me.Frame1.Controls.Add(Me.NomeSocietà)
        Me.Frame1.Controls.Add(Me.DataTipoAnagr)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.Label34)
        Me.Frame1.Controls.Add(Me.Label33)
        Me.Frame1.Controls.Add(Me.Label32)
        Me.Frame1.Controls.Add(Me.Label31)
        Me.Frame1.Controls.Add(Me.Label26)
        Me.Frame1.Controls.Add(Me.Label24)
        Me.Frame1.Controls.Add(Me.Label23)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label14)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(24, 194)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1296, 147)
        Me.Frame1.TabIndex = 112
        Me.Frame1.TabStop = False
        '
        'Sportello
        '
        Me.Sportello.AcceptsReturn = True
        Me.Sportello.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Sportello.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Sportello.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sportello.Location = New System.Drawing.Point(741, 90)
        Me.Sportello.MaxLength = 100
        Me.Sportello.Name = "Sportello"
        Me.Sportello.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sportello.Size = New System.Drawing.Size(541, 20)
        Me.Sportello.TabIndex = 81
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(648, 93)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(89, 15)
        Me.Label37.TabIndex = 82
        Me.Label37.Text = "Agency"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CCorrente
        '
        Me.CCorrente.AcceptsReturn = True
        Me.CCorrente.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CCorrente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CCorrente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CCorrente.Location = New System.Drawing.Point(993, 118)
        Me.CCorrente.MaxLength = 20
        Me.CCorrente.Name = "CCorrente"
        Me.CCorrente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CCorrente.Size = New System.Drawing.Size(177, 20)
        Me.CCorrente.TabIndex = 11
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(912, 121)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(81, 15)
        Me.Label30.TabIndex = 80
        Me.Label30.Text = "Account Nr."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Badge
        '
        Me.Badge.AcceptsReturn = True
        Me.Badge.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Badge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Badge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Badge.Location = New System.Drawing.Point(927, 17)
        Me.Badge.MaxLength = 20
        Me.Badge.Name = "Badge"
        Me.Badge.ReadOnly = True
        Me.Badge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Badge.Size = New System.Drawing.Size(160, 20)
        Me.Badge.TabIndex = 12
        Me.Badge.TabStop = False
        '
        'p_iva
        '
        Me.p_iva.AcceptsReturn = True
        Me.p_iva.BackColor = System.Drawing.SystemColors.Window
        Me.p_iva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.p_iva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.p_iva.Location = New System.Drawing.Point(453, 67)
        Me.p_iva.MaxLength = 13
        Me.p_iva.Name = "p_iva"
        Me.p_iva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.p_iva.Size = New System.Drawing.Size(233, 20)
        Me.p_iva.TabIndex = 14
        '
        'Codice_fiscale
        '
        Me.Codice_fiscale.AcceptsReturn = True
        Me.Codice_fiscale.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Codice_fiscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Codice_fiscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Codice_fiscale.Location = New System.Drawing.Point(101, 67)
        Me.Codice_fiscale.MaxLength = 16
        Me.Codice_fiscale.Name = "Codice_fiscale"
        Me.Codice_fiscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Codice_fiscale.Size = New System.Drawing.Size(225, 20)
        Me.Codice_fiscale.TabIndex = 6
        '
        'DataCombo2
        '
        Me.DataCombo2.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(1127, 42)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(155, 21)
        Me.DataCombo2.TabIndex = 5
        '
        'statooprovincia
        '
        Me.statooprovincia.AcceptsReturn = True
        Me.statooprovincia.BackColor = System.Drawing.Color.White
        Me.statooprovincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.statooprovincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.statooprovincia.Location = New System.Drawing.Point(1036, 42)
        Me.statooprovincia.MaxLength = 2
        Me.statooprovincia.Name = "statooprovincia"
        Me.statooprovincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.statooprovincia.Size = New System.Drawing.Size(33, 20)
        Me.statooprovincia.TabIndex = 5
        '
        'DataCombo1
        '
        Me.DataCombo1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(717, 42)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(273, 21)
        Me.DataCombo1.TabIndex = 4
        '
        'Cap
        '
        Me.Cap.AcceptsReturn = True
        Me.Cap.BackColor = System.Drawing.SystemColors.Window
        Me.Cap.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cap.Location = New System.Drawing.Point(585, 42)
        Me.Cap.MaxLength = 5
        Me.Cap.Name = "Cap"
        Me.Cap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cap.Size = New System.Drawing.Size(87, 20)
        Me.Cap.TabIndex = 3
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(101, 42)
        Me.Indirizzo.MaxLength = 50
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzo.Size = New System.Drawing.Size(385, 20)
        Me.Indirizzo.TabIndex = 2
        '
        'NomeSocietà
        '
        Me.NomeSocietà.AcceptsReturn = True
        Me.NomeSocietà.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.NomeSocietà.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeSocietà.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeSocietà.Location = New System.Drawing.Point(101, 17)
        Me.NomeSocietà.MaxLength = 60
        Me.NomeSocietà.Name = "NomeSocietà"
        Me.NomeSocietà.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeSocietà.Size = New System.Drawing.Size(385, 20)
        Me.NomeSocietà.TabIndex = 0
        '
        'DataTipoAnagr
        '
        Me.DataTipoAnagr.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataTipoAnagr.FormattingEnabled = True
        Me.DataTipoAnagr.Location = New System.Drawing.Point(583, 17)
        Me.DataTipoAnagr.Name = "DataTipoAnagr"
        Me.DataTipoAnagr.Size = New System.Drawing.Size(225, 21)
        Me.DataTipoAnagr.TabIndex = 1
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(490, 20)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(89, 15)
        Me.Label35.TabIndex = 78
        Me.Label35.Text = "Kind"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(812, 20)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(89, 15)
        Me.Label34.TabIndex = 69
        Me.Label34.Text = "BADGE"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(8, 95)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(89, 15)
        Me.Label33.TabIndex = 68
        Me.Label33.Text = "Bank"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(8, 121)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(89, 15)
        Me.Label32.TabIndex = 67
        Me.Label32.Text = "Nominee C/C"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(680, 121)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(49, 15)
        Me.Label31.TabIndex = 66
        Me.Label31.Text = "SWIFT"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(427, 121)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(49, 15)
        Me.Label26.TabIndex = 61
        Me.Label26.Text = "IBAN"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(333, 70)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(114, 15)
        Me.Label24.TabIndex = 53
        Me.Label24.Text = "VAT Number"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(8, 70)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(89, 15)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = "TIN Number"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(1075, 45)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(46, 15)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Country"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(996, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(46, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Distr"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(678, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(41, 15)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Town"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(492, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(89, 15)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "ZIP Code"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(8, 45)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(89, 15)
        Me.Label13.TabIndex = 36
        Me.Label13.Text = "Address"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(8, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(89, 15)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Name"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(300, 127)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(380, 21)
        Me.DcProgetto.TabIndex = 2
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(220, 130)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(80, 15)
        Me.Label29.TabIndex = 190
        Me.Label29.Text = "Project"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(680, 130)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(130, 15)
        Me.Label22.TabIndex = 189
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(810, 127)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(153, 21)
        Me.ComboSede.TabIndex = 3
        '
        'Description
        '
        Me.Description.AcceptsReturn = True
        Me.Description.BackColor = System.Drawing.SystemColors.Window
        Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Description.Location = New System.Drawing.Point(24, 364)
        Me.Description.Margin = New System.Windows.Forms.Padding(4)
        Me.Description.MaxLength = 60
        Me.Description.Name = "Description"
        Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Description.Size = New System.Drawing.Size(543, 20)
        Me.Description.TabIndex = 6
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Checked = True
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(203, 149)
        Me.Option10.Margin = New System.Windows.Forms.Padding(4)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(23, 15)
        Me.Option10.TabIndex = 193
        Me.Option10.TabStop = True
        Me.Option10.UseVisualStyleBackColor = False
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(400, 149)
        Me.Option11.Margin = New System.Windows.Forms.Padding(4)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(23, 15)
        Me.Option11.TabIndex = 192
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(519, 149)
        Me.Option12.Margin = New System.Windows.Forms.Padding(4)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(19, 15)
        Me.Option12.TabIndex = 191
        Me.Option12.UseVisualStyleBackColor = False
        '
        'RitenutaFiscale
        '
        Me.RitenutaFiscale.AcceptsReturn = True
        Me.RitenutaFiscale.BackColor = System.Drawing.SystemColors.Window
        Me.RitenutaFiscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RitenutaFiscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RitenutaFiscale.Location = New System.Drawing.Point(755, 389)
        Me.RitenutaFiscale.Margin = New System.Windows.Forms.Padding(4)
        Me.RitenutaFiscale.MaxLength = 0
        Me.RitenutaFiscale.Name = "RitenutaFiscale"
        Me.RitenutaFiscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RitenutaFiscale.Size = New System.Drawing.Size(107, 20)
        Me.RitenutaFiscale.TabIndex = 13
        Me.RitenutaFiscale.TabStop = False
        Me.RitenutaFiscale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFattura
        '
        Me.DataFattura.AcceptsReturn = True
        Me.DataFattura.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFattura.Location = New System.Drawing.Point(727, 364)
        Me.DataFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFattura.MaxLength = 0
        Me.DataFattura.Name = "DataFattura"
        Me.DataFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFattura.Size = New System.Drawing.Size(72, 20)
        Me.DataFattura.TabIndex = 8
        '
        'NumeroFattura
        '
        Me.NumeroFattura.AcceptsReturn = True
        Me.NumeroFattura.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroFattura.Location = New System.Drawing.Point(567, 364)
        Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroFattura.MaxLength = 15
        Me.NumeroFattura.Name = "NumeroFattura"
        Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFattura.Size = New System.Drawing.Size(160, 20)
        Me.NumeroFattura.TabIndex = 7
        '
        'DcValute
        '
        Me.DcValute.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DcValute.FormattingEnabled = True
        Me.DcValute.Location = New System.Drawing.Point(799, 364)
        Me.DcValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DcValute.Name = "DcValute"
        Me.DcValute.Size = New System.Drawing.Size(64, 21)
        Me.DcValute.TabIndex = 9
        '
        'DcContatti
        '
        Me.DcContatti.FormattingEnabled = True
        Me.DcContatti.Location = New System.Drawing.Point(570, 165)
        Me.DcContatti.Margin = New System.Windows.Forms.Padding(4)
        Me.DcContatti.Name = "DcContatti"
        Me.DcContatti.Size = New System.Drawing.Size(319, 21)
        Me.DcContatti.TabIndex = 5
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(132, 165)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(428, 21)
        Me.DCBItem.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(431, 149)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(89, 15)
        Me.Label7.TabIndex = 196
        Me.Label7.Text = "Clear filters"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(227, 149)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(196, 15)
        Me.Label8.TabIndex = 195
        Me.Label8.Text = "Only B.Items Project A---->Z"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(46, 149)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(148, 15)
        Me.Label10.TabIndex = 194
        Me.Label10.Text = "View: Digit B.Items"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(642, 392)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(107, 15)
        Me.Label12.TabIndex = 180
        Me.Label12.Text = "Amount"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(570, 149)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(87, 15)
        Me.Label15.TabIndex = 187
        Me.Label15.Text = "Creditor"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(727, 348)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(72, 15)
        Me.Label19.TabIndex = 186
        Me.Label19.Text = "Doc. Date"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(567, 348)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(129, 15)
        Me.Label18.TabIndex = 185
        Me.Label18.Text = "Doc. Number"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(28, 348)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(97, 15)
        Me.Label16.TabIndex = 184
        Me.Label16.Text = "Description"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(799, 348)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(64, 15)
        Me.Label17.TabIndex = 183
        Me.Label17.Text = "Currency"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Valuta
        '
        Me.Valuta.AcceptsReturn = True
        Me.Valuta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Valuta.Location = New System.Drawing.Point(884, 50)
        Me.Valuta.MaxLength = 0
        Me.Valuta.Name = "Valuta"
        Me.Valuta.ReadOnly = True
        Me.Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Valuta.Size = New System.Drawing.Size(77, 20)
        Me.Valuta.TabIndex = 198
        Me.Valuta.TabStop = False
        Me.Valuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(811, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(67, 15)
        Me.Label9.TabIndex = 199
        Me.Label9.Text = "Currency"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(1354, 171)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(89, 50)
        Me.Command7.TabIndex = 200
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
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
        Me.DataGrid1.Location = New System.Drawing.Point(7, 121)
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
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.Size = New System.Drawing.Size(1438, 264)
        Me.DataGrid1.TabIndex = 201
        '
        'DcBitemRF
        '
        Me.DcBitemRF.FormattingEnabled = True
        Me.DcBitemRF.Location = New System.Drawing.Point(229, 389)
        Me.DcBitemRF.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBitemRF.Name = "DcBitemRF"
        Me.DcBitemRF.Size = New System.Drawing.Size(407, 21)
        Me.DcBitemRF.TabIndex = 12
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(1354, 297)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(89, 50)
        Me.Button1.TabIndex = 204
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGrid2.Location = New System.Drawing.Point(7, 6)
        Me.DataGrid2.Name = "DataGrid2"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 18
        Me.DataGrid2.Size = New System.Drawing.Size(1438, 109)
        Me.DataGrid2.TabIndex = 205
        '
        'Importo
        '
        Me.Importo.AcceptsReturn = True
        Me.Importo.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importo.Location = New System.Drawing.Point(970, 364)
        Me.Importo.Margin = New System.Windows.Forms.Padding(4)
        Me.Importo.MaxLength = 0
        Me.Importo.Name = "Importo"
        Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importo.Size = New System.Drawing.Size(107, 20)
        Me.Importo.TabIndex = 11
        Me.Importo.TabStop = False
        Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(971, 348)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(107, 15)
        Me.Label25.TabIndex = 206
        Me.Label25.Text = "Amount of payment"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(1326, 18)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(89, 50)
        Me.Button2.TabIndex = 208
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.C_CBI)
        Me.Panel1.Controls.Add(Me.Label38)
        Me.Panel1.Controls.Add(Me.C_SIA)
        Me.Panel1.Controls.Add(Me.Label39)
        Me.Panel1.Controls.Add(Me.MioBic)
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.CheckSepa)
        Me.Panel1.Controls.Add(Me.CheckEuro)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.CCorr)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.IbanSwift)
        Me.Panel1.Controls.Add(Me.CheckEstero)
        Me.Panel1.Controls.Add(Me.DCBanca)
        Me.Panel1.Controls.Add(Me.lblLabels1)
        Me.Panel1.Controls.Add(Me.Valuta)
        Me.Panel1.Controls.Add(Me.NomeB)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(16, 35)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1436, 85)
        Me.Panel1.TabIndex = 0
        '
        'C_CBI
        '
        Me.C_CBI.AcceptsReturn = True
        Me.C_CBI.BackColor = System.Drawing.Color.White
        Me.C_CBI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_CBI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_CBI.Location = New System.Drawing.Point(694, 3)
        Me.C_CBI.MaxLength = 50
        Me.C_CBI.Name = "C_CBI"
        Me.C_CBI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_CBI.Size = New System.Drawing.Size(162, 20)
        Me.C_CBI.TabIndex = 222
        Me.C_CBI.TabStop = False
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(601, 6)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(85, 15)
        Me.Label38.TabIndex = 221
        Me.Label38.Text = "CBI"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C_SIA
        '
        Me.C_SIA.AcceptsReturn = True
        Me.C_SIA.BackColor = System.Drawing.Color.White
        Me.C_SIA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_SIA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_SIA.Location = New System.Drawing.Point(535, 3)
        Me.C_SIA.MaxLength = 50
        Me.C_SIA.Name = "C_SIA"
        Me.C_SIA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_SIA.Size = New System.Drawing.Size(66, 20)
        Me.C_SIA.TabIndex = 220
        Me.C_SIA.TabStop = False
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(444, 6)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(85, 15)
        Me.Label39.TabIndex = 219
        Me.Label39.Text = "SIA"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MioBic
        '
        Me.MioBic.AcceptsReturn = True
        Me.MioBic.BackColor = System.Drawing.Color.White
        Me.MioBic.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MioBic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MioBic.Location = New System.Drawing.Point(1088, 27)
        Me.MioBic.MaxLength = 50
        Me.MioBic.Name = "MioBic"
        Me.MioBic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MioBic.Size = New System.Drawing.Size(228, 20)
        Me.MioBic.TabIndex = 214
        Me.MioBic.TabStop = False
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(999, 29)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(85, 15)
        Me.Label28.TabIndex = 213
        Me.Label28.Text = "BIC - SWIFT"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckSepa
        '
        Me.CheckSepa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckSepa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckSepa.Location = New System.Drawing.Point(13, 6)
        Me.CheckSepa.Name = "CheckSepa"
        Me.CheckSepa.Size = New System.Drawing.Size(110, 15)
        Me.CheckSepa.TabIndex = 212
        Me.CheckSepa.Text = "SEPA"
        Me.CheckSepa.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckSepa.UseVisualStyleBackColor = True
        '
        'CheckEuro
        '
        Me.CheckEuro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckEuro.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckEuro.Location = New System.Drawing.Point(155, 6)
        Me.CheckEuro.Name = "CheckEuro"
        Me.CheckEuro.Size = New System.Drawing.Size(112, 15)
        Me.CheckEuro.TabIndex = 209
        Me.CheckEuro.Text = "Payment In €"
        Me.CheckEuro.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckEuro.UseVisualStyleBackColor = True
        '
        'ImportoEmissioneBanca
        '
        Me.ImportoEmissioneBanca.AcceptsReturn = True
        Me.ImportoEmissioneBanca.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoEmissioneBanca.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoEmissioneBanca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoEmissioneBanca.Location = New System.Drawing.Point(1120, 355)
        Me.ImportoEmissioneBanca.MaxLength = 0
        Me.ImportoEmissioneBanca.Name = "ImportoEmissioneBanca"
        Me.ImportoEmissioneBanca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoEmissioneBanca.Size = New System.Drawing.Size(105, 20)
        Me.ImportoEmissioneBanca.TabIndex = 211
        Me.ImportoEmissioneBanca.TabStop = False
        Me.ImportoEmissioneBanca.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(1120, 340)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(105, 15)
        Me.Label27.TabIndex = 210
        Me.Label27.Text = "Bank Amount"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(-5, 624)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1438, 9)
        Me.ProgressBar1.TabIndex = 212
        Me.ProgressBar1.Visible = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(1354, 234)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(89, 50)
        Me.Button3.TabIndex = 213
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, 416)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1460, 420)
        Me.TabControl1.TabIndex = 214
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.DataGrid1)
        Me.TabPage1.Controls.Add(Me.DataGrid2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1452, 394)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "List"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.DataGrid3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1452, 394)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Personal data"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'DataGrid3
        '
        Me.DataGrid3.AllowUserToAddRows = False
        Me.DataGrid3.AllowUserToDeleteRows = False
        Me.DataGrid3.AllowUserToOrderColumns = True
        Me.DataGrid3.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGrid3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid3.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGrid3.Location = New System.Drawing.Point(7, 6)
        Me.DataGrid3.Name = "DataGrid3"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGrid3.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid3.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid3.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid3.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowTemplate.Height = 18
        Me.DataGrid3.Size = New System.Drawing.Size(1438, 382)
        Me.DataGrid3.TabIndex = 202
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DataGridCVS)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1452, 394)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Currency Statistical Surveys"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'DataGridCVS
        '
        Me.DataGridCVS.AllowUserToAddRows = False
        Me.DataGridCVS.AllowUserToDeleteRows = False
        Me.DataGridCVS.AllowUserToOrderColumns = True
        Me.DataGridCVS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCVS.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridCVS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridCVS.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridCVS.Location = New System.Drawing.Point(8, 6)
        Me.DataGridCVS.Name = "DataGridCVS"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCVS.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridCVS.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCVS.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridCVS.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCVS.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCVS.RowTemplate.Height = 18
        Me.DataGridCVS.Size = New System.Drawing.Size(1438, 382)
        Me.DataGridCVS.TabIndex = 206
        '
        'ImportoVal
        '
        Me.ImportoVal.AcceptsReturn = True
        Me.ImportoVal.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ImportoVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoVal.Location = New System.Drawing.Point(863, 364)
        Me.ImportoVal.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoVal.MaxLength = 0
        Me.ImportoVal.Name = "ImportoVal"
        Me.ImportoVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoVal.Size = New System.Drawing.Size(107, 20)
        Me.ImportoVal.TabIndex = 10
        Me.ImportoVal.TabStop = False
        Me.ImportoVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(864, 348)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(107, 15)
        Me.Label36.TabIndex = 215
        Me.Label36.Text = "Amount in Currency"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PagamentiEmissione3
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1464, 834)
        Me.Controls.Add(Me.ImportoVal)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.RitenutaFiscale)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.ImportoEmissioneBanca)
        Me.Controls.Add(Me.DataFattura)
        Me.Controls.Add(Me.lblLabels2)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.NumeroFattura)
        Me.Controls.Add(Me.ImportoEmissione)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.lblLabels0)
        Me.Controls.Add(Me.DcValute)
        Me.Controls.Add(Me.Importo)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.DcContatti)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label56)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.DcBitemRF)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Command7)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimizeBox = False
        Me.Name = "PagamentiEmissione3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.DataGridCVS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
