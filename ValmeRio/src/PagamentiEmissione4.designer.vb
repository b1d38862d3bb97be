Partial Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla utilizzando l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PagamentiEmissione4))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CheckEstero = New System.Windows.Forms.CheckBox()
        Me.ImportoPagamenti = New System.Windows.Forms.TextBox()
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
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.DcValute = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Valuta = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Importo = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.C_CBI = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.C_SIA = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.MioBic = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.CheckSepa = New System.Windows.Forms.CheckBox()
        Me.CheckEuro = New System.Windows.Forms.CheckBox()
        Me.ImportoEmissioneBanca = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ImportoVal = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.DSwift = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DCCorr = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DIban = New System.Windows.Forms.TextBox()
        Me.NomeBD = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Intestatario = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Citta = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DcStati = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ImportoEmissione = New System.Windows.Forms.TextBox()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblLabels4 = New System.Windows.Forms.Label()
        Me.TotaleDistinta = New System.Windows.Forms.TextBox()
        Me.ImportoEmissione1 = New System.Windows.Forms.TextBox()
        Me.lblLabels3 = New System.Windows.Forms.Label()
        Me.CheckSepa1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.C_CBI1 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.C_SIA1 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.SystemColors.Control
        Me.Label56.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label56.Location = New System.Drawing.Point(3, 116)
        Me.Label56.Name = "Label56"
        Me.Label56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label56.Size = New System.Drawing.Size(104, 15)
        Me.Label56.TabIndex = 197
        Me.Label56.Text = "Credit Bank"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label56, "Debit = Dare")
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1364, 175)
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
        Me.Command2.Location = New System.Drawing.Point(1174, 175)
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
        Me.Label21.Text = "Manual Submission of Funds Transfer"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckEstero
        '
        Me.CheckEstero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckEstero.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckEstero.Location = New System.Drawing.Point(333, 3)
        Me.CheckEstero.Name = "CheckEstero"
        Me.CheckEstero.Size = New System.Drawing.Size(115, 15)
        Me.CheckEstero.TabIndex = 19
        Me.CheckEstero.Text = "Int.Payment"
        Me.CheckEstero.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckEstero.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CheckEstero.UseVisualStyleBackColor = True
        '
        'ImportoPagamenti
        '
        Me.ImportoPagamenti.AcceptsReturn = True
        Me.ImportoPagamenti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoPagamenti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoPagamenti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoPagamenti.Location = New System.Drawing.Point(942, 204)
        Me.ImportoPagamenti.MaxLength = 0
        Me.ImportoPagamenti.Name = "ImportoPagamenti"
        Me.ImportoPagamenti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoPagamenti.Size = New System.Drawing.Size(105, 20)
        Me.ImportoPagamenti.TabIndex = 16
        Me.ImportoPagamenti.TabStop = False
        Me.ImportoPagamenti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCBanca
        '
        Me.DCBanca.FormattingEnabled = True
        Me.DCBanca.Location = New System.Drawing.Point(103, 22)
        Me.DCBanca.Name = "DCBanca"
        Me.DCBanca.Size = New System.Drawing.Size(492, 21)
        Me.DCBanca.TabIndex = 0
        '
        'lblLabels1
        '
        Me.lblLabels1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblLabels1.Location = New System.Drawing.Point(10, 27)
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
        Me.lblLabels2.Location = New System.Drawing.Point(942, 189)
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
        Me.Label3.Location = New System.Drawing.Point(530, 48)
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
        Me.CCorr.Location = New System.Drawing.Point(629, 45)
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
        Me.Label2.Location = New System.Drawing.Point(10, 48)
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
        Me.NomeB.Location = New System.Drawing.Point(103, 45)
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
        Me.Label1.Location = New System.Drawing.Point(601, 25)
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
        Me.IbanSwift.Location = New System.Drawing.Point(694, 22)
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
        Me.TextBox2.Location = New System.Drawing.Point(127, 91)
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
        Me.lblLabels0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels0.Location = New System.Drawing.Point(5, 94)
        Me.lblLabels0.Name = "lblLabels0"
        Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels0.Size = New System.Drawing.Size(122, 15)
        Me.lblLabels0.TabIndex = 110
        Me.lblLabels0.Text = "Submission Date"
        Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(291, 91)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(380, 21)
        Me.DcProgetto.TabIndex = 2
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(211, 94)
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
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Navy
        Me.Label22.Location = New System.Drawing.Point(357, 158)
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
        Me.ComboSede.Location = New System.Drawing.Point(487, 155)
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
        Me.Description.Location = New System.Drawing.Point(3, 204)
        Me.Description.Margin = New System.Windows.Forms.Padding(4)
        Me.Description.MaxLength = 60
        Me.Description.Name = "Description"
        Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Description.Size = New System.Drawing.Size(543, 20)
        Me.Description.TabIndex = 6
        '
        'DcValute
        '
        Me.DcValute.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DcValute.FormattingEnabled = True
        Me.DcValute.Location = New System.Drawing.Point(546, 204)
        Me.DcValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DcValute.Name = "DcValute"
        Me.DcValute.Size = New System.Drawing.Size(64, 21)
        Me.DcValute.TabIndex = 9
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(107, 113)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(428, 21)
        Me.DCBItem.TabIndex = 4
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(3, 188)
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
        Me.Label17.Location = New System.Drawing.Point(546, 188)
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
        Me.Valuta.Location = New System.Drawing.Point(884, 45)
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
        Me.Label9.Location = New System.Drawing.Point(811, 48)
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
        Me.Command7.Location = New System.Drawing.Point(1267, 84)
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
        Me.DataGrid1.Location = New System.Drawing.Point(9, 347)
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
        Me.DataGrid1.Size = New System.Drawing.Size(1438, 415)
        Me.DataGrid1.TabIndex = 201
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(1364, 84)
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
        Me.DataGrid2.Location = New System.Drawing.Point(9, 232)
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
        Me.Importo.Location = New System.Drawing.Point(717, 204)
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
        Me.Label25.Location = New System.Drawing.Point(717, 188)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(107, 15)
        Me.Label25.TabIndex = 206
        Me.Label25.Text = "Sending Amount"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(1353, 13)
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
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.C_SIA)
        Me.Panel1.Controls.Add(Me.Label12)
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
        Me.Panel1.Location = New System.Drawing.Point(4, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1449, 79)
        Me.Panel1.TabIndex = 0
        '
        'C_CBI
        '
        Me.C_CBI.AcceptsReturn = True
        Me.C_CBI.BackColor = System.Drawing.Color.White
        Me.C_CBI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_CBI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_CBI.Location = New System.Drawing.Point(703, 1)
        Me.C_CBI.MaxLength = 50
        Me.C_CBI.Name = "C_CBI"
        Me.C_CBI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_CBI.Size = New System.Drawing.Size(87, 20)
        Me.C_CBI.TabIndex = 218
        Me.C_CBI.TabStop = False
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(618, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(85, 15)
        Me.Label13.TabIndex = 217
        Me.Label13.Text = "CBI"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C_SIA
        '
        Me.C_SIA.AcceptsReturn = True
        Me.C_SIA.BackColor = System.Drawing.Color.White
        Me.C_SIA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_SIA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_SIA.Location = New System.Drawing.Point(552, 0)
        Me.C_SIA.MaxLength = 50
        Me.C_SIA.Name = "C_SIA"
        Me.C_SIA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_SIA.Size = New System.Drawing.Size(43, 20)
        Me.C_SIA.TabIndex = 216
        Me.C_SIA.TabStop = False
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(467, 2)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(85, 15)
        Me.Label12.TabIndex = 215
        Me.Label12.Text = "SIA"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MioBic
        '
        Me.MioBic.AcceptsReturn = True
        Me.MioBic.BackColor = System.Drawing.Color.White
        Me.MioBic.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MioBic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MioBic.Location = New System.Drawing.Point(1088, 22)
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
        Me.Label28.Location = New System.Drawing.Point(999, 24)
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
        Me.CheckSepa.Location = New System.Drawing.Point(13, 3)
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
        Me.CheckEuro.Location = New System.Drawing.Point(165, 3)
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
        Me.ImportoEmissioneBanca.Location = New System.Drawing.Point(831, 204)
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
        Me.Label27.Location = New System.Drawing.Point(831, 189)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(105, 15)
        Me.Label27.TabIndex = 210
        Me.Label27.Text = "Bank Amount"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(1267, 174)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(89, 50)
        Me.Button3.TabIndex = 213
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'ImportoVal
        '
        Me.ImportoVal.AcceptsReturn = True
        Me.ImportoVal.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ImportoVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoVal.Location = New System.Drawing.Point(610, 204)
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
        Me.Label36.Location = New System.Drawing.Point(610, 188)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(107, 15)
        Me.Label36.TabIndex = 215
        Me.Label36.Text = "Import Currency"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DSwift
        '
        Me.DSwift.AcceptsReturn = True
        Me.DSwift.BackColor = System.Drawing.Color.White
        Me.DSwift.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DSwift.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DSwift.Location = New System.Drawing.Point(1015, 113)
        Me.DSwift.MaxLength = 50
        Me.DSwift.Name = "DSwift"
        Me.DSwift.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DSwift.Size = New System.Drawing.Size(228, 20)
        Me.DSwift.TabIndex = 223
        Me.DSwift.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(930, 116)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(85, 15)
        Me.Label4.TabIndex = 222
        Me.Label4.Text = "BIC - SWIFT"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(3, 158)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(104, 15)
        Me.Label5.TabIndex = 221
        Me.Label5.Text = "Account Nr."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DCCorr
        '
        Me.DCCorr.AcceptsReturn = True
        Me.DCCorr.BackColor = System.Drawing.Color.White
        Me.DCCorr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DCCorr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DCCorr.Location = New System.Drawing.Point(107, 155)
        Me.DCCorr.MaxLength = 12
        Me.DCCorr.Name = "DCCorr"
        Me.DCCorr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DCCorr.Size = New System.Drawing.Size(250, 20)
        Me.DCCorr.TabIndex = 217
        Me.DCCorr.TabStop = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(535, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(93, 15)
        Me.Label6.TabIndex = 219
        Me.Label6.Text = "IBAN"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DIban
        '
        Me.DIban.AcceptsReturn = True
        Me.DIban.BackColor = System.Drawing.Color.White
        Me.DIban.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DIban.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DIban.Location = New System.Drawing.Point(628, 113)
        Me.DIban.MaxLength = 34
        Me.DIban.Name = "DIban"
        Me.DIban.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DIban.Size = New System.Drawing.Size(302, 20)
        Me.DIban.TabIndex = 216
        Me.DIban.TabStop = False
        '
        'NomeBD
        '
        Me.NomeBD.AcceptsReturn = True
        Me.NomeBD.BackColor = System.Drawing.Color.White
        Me.NomeBD.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeBD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeBD.Location = New System.Drawing.Point(107, 134)
        Me.NomeBD.MaxLength = 100
        Me.NomeBD.Name = "NomeBD"
        Me.NomeBD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeBD.Size = New System.Drawing.Size(428, 20)
        Me.NomeBD.TabIndex = 218
        Me.NomeBD.TabStop = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(3, 137)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(104, 15)
        Me.Label7.TabIndex = 220
        Me.Label7.Text = "Bank Name"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(535, 137)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(93, 15)
        Me.Label8.TabIndex = 225
        Me.Label8.Text = "Nominee"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Intestatario
        '
        Me.Intestatario.AcceptsReturn = True
        Me.Intestatario.BackColor = System.Drawing.Color.White
        Me.Intestatario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Intestatario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Intestatario.Location = New System.Drawing.Point(628, 134)
        Me.Intestatario.MaxLength = 100
        Me.Intestatario.Name = "Intestatario"
        Me.Intestatario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Intestatario.Size = New System.Drawing.Size(302, 20)
        Me.Intestatario.TabIndex = 224
        Me.Intestatario.TabStop = False
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(930, 137)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(85, 15)
        Me.Label10.TabIndex = 227
        Me.Label10.Text = "Town"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Citta
        '
        Me.Citta.AcceptsReturn = True
        Me.Citta.BackColor = System.Drawing.Color.White
        Me.Citta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Citta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Citta.Location = New System.Drawing.Point(1015, 134)
        Me.Citta.MaxLength = 50
        Me.Citta.Name = "Citta"
        Me.Citta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Citta.Size = New System.Drawing.Size(228, 20)
        Me.Citta.TabIndex = 226
        Me.Citta.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(640, 158)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(85, 15)
        Me.Label11.TabIndex = 229
        Me.Label11.Text = "Country"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcStati
        '
        Me.DcStati.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.DcStati.FormattingEnabled = True
        Me.DcStati.Location = New System.Drawing.Point(709, 156)
        Me.DcStati.Name = "DcStati"
        Me.DcStati.Size = New System.Drawing.Size(221, 21)
        Me.DcStati.TabIndex = 230
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(1053, 189)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(105, 15)
        Me.Label14.TabIndex = 231
        Me.Label14.Text = "Amount Submited"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImportoEmissione
        '
        Me.ImportoEmissione.AcceptsReturn = True
        Me.ImportoEmissione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoEmissione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoEmissione.Location = New System.Drawing.Point(1053, 204)
        Me.ImportoEmissione.MaxLength = 0
        Me.ImportoEmissione.Name = "ImportoEmissione"
        Me.ImportoEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoEmissione.Size = New System.Drawing.Size(105, 20)
        Me.ImportoEmissione.TabIndex = 232
        Me.ImportoEmissione.TabStop = False
        Me.ImportoEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Location = New System.Drawing.Point(0, 32)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(1464, 794)
        Me.TabControl2.TabIndex = 233
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DataGrid1)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.DataGrid2)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Command7)
        Me.TabPage2.Controls.Add(Me.ImportoEmissione)
        Me.TabPage2.Controls.Add(Me.DcProgetto)
        Me.TabPage2.Controls.Add(Me.DcStati)
        Me.TabPage2.Controls.Add(Me.Label29)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label22)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.Citta)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.ComboSede)
        Me.TabPage2.Controls.Add(Me.Intestatario)
        Me.TabPage2.Controls.Add(Me.Label17)
        Me.TabPage2.Controls.Add(Me.DSwift)
        Me.TabPage2.Controls.Add(Me.DCBItem)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label56)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label25)
        Me.TabPage2.Controls.Add(Me.DCCorr)
        Me.TabPage2.Controls.Add(Me.TextBox2)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Description)
        Me.TabPage2.Controls.Add(Me.DIban)
        Me.TabPage2.Controls.Add(Me.Importo)
        Me.TabPage2.Controls.Add(Me.NomeBD)
        Me.TabPage2.Controls.Add(Me.DcValute)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.lblLabels0)
        Me.TabPage2.Controls.Add(Me.ImportoVal)
        Me.TabPage2.Controls.Add(Me.ImportoPagamenti)
        Me.TabPage2.Controls.Add(Me.Label36)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.lblLabels2)
        Me.TabPage2.Controls.Add(Me.ImportoEmissioneBanca)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.Command2)
        Me.TabPage2.Controls.Add(Me.Command4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1456, 768)
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "Insertion of bills"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ProgressBar1)
        Me.TabPage3.Controls.Add(Me.lblLabels4)
        Me.TabPage3.Controls.Add(Me.TotaleDistinta)
        Me.TabPage3.Controls.Add(Me.ImportoEmissione1)
        Me.TabPage3.Controls.Add(Me.lblLabels3)
        Me.TabPage3.Controls.Add(Me.CheckSepa1)
        Me.TabPage3.Controls.Add(Me.CheckBox2)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.Combo1)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Controls.Add(Me.Command3)
        Me.TabPage3.Controls.Add(Me.Button5)
        Me.TabPage3.Controls.Add(Me.DataGridView1)
        Me.TabPage3.Controls.Add(Me.Button6)
        Me.TabPage3.Controls.Add(Me.C_CBI1)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.C_SIA1)
        Me.TabPage3.Controls.Add(Me.Label20)
        Me.TabPage3.Controls.Add(Me.TextBox1)
        Me.TabPage3.Controls.Add(Me.TextBox3)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.Label18)
        Me.TabPage3.Controls.Add(Me.Button4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1456, 768)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "Separate Emit"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(6, 62)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1440, 9)
        Me.ProgressBar1.TabIndex = 236
        Me.ProgressBar1.Visible = False
        '
        'lblLabels4
        '
        Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels4.Location = New System.Drawing.Point(876, 11)
        Me.lblLabels4.Name = "lblLabels4"
        Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels4.Size = New System.Drawing.Size(93, 15)
        Me.lblLabels4.TabIndex = 235
        Me.lblLabels4.Text = "Total List"
        Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TotaleDistinta
        '
        Me.TotaleDistinta.AcceptsReturn = True
        Me.TotaleDistinta.BackColor = System.Drawing.SystemColors.Info
        Me.TotaleDistinta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleDistinta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleDistinta.Location = New System.Drawing.Point(878, 31)
        Me.TotaleDistinta.MaxLength = 0
        Me.TotaleDistinta.Name = "TotaleDistinta"
        Me.TotaleDistinta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleDistinta.Size = New System.Drawing.Size(89, 20)
        Me.TotaleDistinta.TabIndex = 234
        Me.TotaleDistinta.TabStop = False
        Me.TotaleDistinta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoEmissione1
        '
        Me.ImportoEmissione1.AcceptsReturn = True
        Me.ImportoEmissione1.BackColor = System.Drawing.SystemColors.Info
        Me.ImportoEmissione1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoEmissione1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoEmissione1.Location = New System.Drawing.Point(776, 31)
        Me.ImportoEmissione1.MaxLength = 0
        Me.ImportoEmissione1.Name = "ImportoEmissione1"
        Me.ImportoEmissione1.ReadOnly = True
        Me.ImportoEmissione1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoEmissione1.Size = New System.Drawing.Size(89, 20)
        Me.ImportoEmissione1.TabIndex = 232
        Me.ImportoEmissione1.TabStop = False
        Me.ImportoEmissione1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLabels3
        '
        Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels3.Location = New System.Drawing.Point(754, 9)
        Me.lblLabels3.Name = "lblLabels3"
        Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels3.Size = New System.Drawing.Size(133, 15)
        Me.lblLabels3.TabIndex = 233
        Me.lblLabels3.Text = "Disposal amount"
        Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckSepa1
        '
        Me.CheckSepa1.BackColor = System.Drawing.SystemColors.Info
        Me.CheckSepa1.Enabled = False
        Me.CheckSepa1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckSepa1.ForeColor = System.Drawing.Color.Navy
        Me.CheckSepa1.Location = New System.Drawing.Point(8, 33)
        Me.CheckSepa1.Name = "CheckSepa1"
        Me.CheckSepa1.Size = New System.Drawing.Size(110, 15)
        Me.CheckSepa1.TabIndex = 231
        Me.CheckSepa1.Text = "SEPA"
        Me.CheckSepa1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckSepa1.UseVisualStyleBackColor = False
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.SystemColors.Info
        Me.CheckBox2.Enabled = False
        Me.CheckBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox2.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox2.Location = New System.Drawing.Point(118, 32)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(102, 17)
        Me.CheckBox2.TabIndex = 230
        Me.CheckBox2.Text = "Payment In €"
        Me.CheckBox2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.BackColor = System.Drawing.SystemColors.Info
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox1.Location = New System.Drawing.Point(220, 32)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(102, 17)
        Me.CheckBox1.TabIndex = 229
        Me.CheckBox1.Text = "Int.Payment"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Info
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(386, 30)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(377, 21)
        Me.Combo1.TabIndex = 227
        Me.Combo1.TabStop = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Info
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(322, 33)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(64, 15)
        Me.Label23.TabIndex = 228
        Me.Label23.Text = "Account"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(994, 6)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(105, 50)
        Me.Command3.TabIndex = 226
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(1109, 6)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button5.Size = New System.Drawing.Size(105, 50)
        Me.Button5.TabIndex = 225
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button5.UseVisualStyleBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridView1.Location = New System.Drawing.Point(6, 79)
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridView1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridView1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridView1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridView1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowTemplate.Height = 18
        Me.DataGridView1.Size = New System.Drawing.Size(1440, 524)
        Me.DataGridView1.TabIndex = 224
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.Control
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(1224, 6)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button6.Size = New System.Drawing.Size(105, 50)
        Me.Button6.TabIndex = 223
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button6.UseVisualStyleBackColor = False
        '
        'C_CBI1
        '
        Me.C_CBI1.AcceptsReturn = True
        Me.C_CBI1.BackColor = System.Drawing.Color.White
        Me.C_CBI1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_CBI1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_CBI1.Location = New System.Drawing.Point(221, 6)
        Me.C_CBI1.MaxLength = 50
        Me.C_CBI1.Name = "C_CBI1"
        Me.C_CBI1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_CBI1.Size = New System.Drawing.Size(87, 20)
        Me.C_CBI1.TabIndex = 222
        Me.C_CBI1.TabStop = False
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(136, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(85, 20)
        Me.Label19.TabIndex = 221
        Me.Label19.Text = "CBI"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'C_SIA1
        '
        Me.C_SIA1.AcceptsReturn = True
        Me.C_SIA1.BackColor = System.Drawing.Color.White
        Me.C_SIA1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_SIA1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_SIA1.Location = New System.Drawing.Point(93, 6)
        Me.C_SIA1.MaxLength = 50
        Me.C_SIA1.Name = "C_SIA1"
        Me.C_SIA1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_SIA1.Size = New System.Drawing.Size(43, 20)
        Me.C_SIA1.TabIndex = 220
        Me.C_SIA1.TabStop = False
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(8, 6)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(85, 20)
        Me.Label20.TabIndex = 219
        Me.Label20.Text = "SIA"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.Location = New System.Drawing.Point(441, 6)
        Me.TextBox1.MaxLength = 50
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(77, 20)
        Me.TextBox1.TabIndex = 111
        Me.TextBox1.TabStop = False
        '
        'TextBox3
        '
        Me.TextBox3.AcceptsReturn = True
        Me.TextBox3.BackColor = System.Drawing.Color.White
        Me.TextBox3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox3.Location = New System.Drawing.Point(633, 6)
        Me.TextBox3.MaxLength = 50
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox3.Size = New System.Drawing.Size(77, 20)
        Me.TextBox3.TabIndex = 110
        Me.TextBox3.TabStop = False
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(313, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(122, 15)
        Me.Label15.TabIndex = 108
        Me.Label15.Text = "Submission Date"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(529, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(89, 15)
        Me.Label18.TabIndex = 109
        Me.Label18.Text = "Value Date"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(1339, 6)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(105, 50)
        Me.Button4.TabIndex = 3
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'PagamentiEmissione4
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1464, 831)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimizeBox = False
        Me.Name = "PagamentiEmissione4"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
