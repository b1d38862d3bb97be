Partial Class CespitiInserimento
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CespitiInserimento))
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command3 = New System.Windows.Forms.Button
		Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
		Me.NumeroFattura = New System.Windows.Forms.TextBox
		Me.Command8 = New System.Windows.Forms.Button
		Me.Option12 = New System.Windows.Forms.RadioButton
		Me.Option11 = New System.Windows.Forms.RadioButton
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
		Me.Option10 = New System.Windows.Forms.RadioButton
		Me.DataTransazione = New System.Windows.Forms.TextBox
		Me.Titolo = New System.Windows.Forms.TextBox
		Me.Command2 = New System.Windows.Forms.Button
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.QuotaAmm = New System.Windows.Forms.TextBox
		Me.Prezzo = New System.Windows.Forms.TextBox
		Me.N_pn = New System.Windows.Forms.TextBox
		Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
		Me.Euro = New System.Windows.Forms.TextBox
		Me.Importo = New System.Windows.Forms.TextBox
		Me.QuotaAmmAcc = New System.Windows.Forms.TextBox
		Me.Quantita = New System.Windows.Forms.TextBox
		Me.Descrizione = New System.Windows.Forms.TextBox
		Me.Marca = New System.Windows.Forms.TextBox
		Me.DataInstallazione = New System.Windows.Forms.TextBox
		Me.DataAcquisto = New System.Windows.Forms.TextBox
		Me.DataInProcedura = New System.Windows.Forms.TextBox
		Me.N_Sede = New System.Windows.Forms.TextBox
		Me.DCStato = New System.Windows.Forms.ComboBox
		Me.DCContatti = New System.Windows.Forms.ComboBox
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.DcProgettoL = New System.Windows.Forms.ComboBox
		Me.DCSede = New System.Windows.Forms.ComboBox
		Me.DCConservazione = New System.Windows.Forms.ComboBox
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.DcBItemFondo = New System.Windows.Forms.ComboBox
		Me.DcBItemQuota = New System.Windows.Forms.ComboBox
		Me.DCValute = New System.Windows.Forms.ComboBox
		Me.DcProcAcq = New System.Windows.Forms.ComboBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.lblLabels0 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label26 = New System.Windows.Forms.Label
		Me.lblLabels1 = New System.Windows.Forms.Label
		Me.lblLabels2 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.lblLabels3 = New System.Windows.Forms.Label
		Me.lblLabels4 = New System.Windows.Forms.Label
		Me.lblLabels5 = New System.Windows.Forms.Label
		Me.lblLabels6 = New System.Windows.Forms.Label
		Me.lblLabels7 = New System.Windows.Forms.Label
		Me.lblLabels8 = New System.Windows.Forms.Label
		Me.lblLabels9 = New System.Windows.Forms.Label
		Me.lblLabels10 = New System.Windows.Forms.Label
		Me.lblLabels11 = New System.Windows.Forms.Label
		Me.lblLabels12 = New System.Windows.Forms.Label
		Me.lblLabels13 = New System.Windows.Forms.Label
		Me.lblLabels14 = New System.Windows.Forms.Label
		Me.lblLabels15 = New System.Windows.Forms.Label
		Me.lblLabels16 = New System.Windows.Forms.Label
		Me.lblLabels17 = New System.Windows.Forms.Label
		Me.lblLabels18 = New System.Windows.Forms.Label
		Me.lblLabels19 = New System.Windows.Forms.Label
		Me.lblLabels20 = New System.Windows.Forms.Label
		Me.lblLabels21 = New System.Windows.Forms.Label
		Me.lblLabels22 = New System.Windows.Forms.Label
		Me.lblLabels23 = New System.Windows.Forms.Label
		Me.lblLabels24 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(2, -1)
		Me.ComboLingua.Margin = New System.Windows.Forms.Padding(2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(40, 21)
		Me.ComboLingua.TabIndex = 138
		Me.ComboLingua.Text = "IT"
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(340, 442)
		Me.Command3.Margin = New System.Windows.Forms.Padding(2)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(92, 50)
		Me.Command3.TabIndex = 137
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		'
		'NumeroFattura
		'
		Me.NumeroFattura.AcceptsReturn = True
		Me.NumeroFattura.BackColor = System.Drawing.SystemColors.Window
		Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NumeroFattura.Location = New System.Drawing.Point(316, 180)
		Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(2)
		Me.NumeroFattura.MaxLength = 15
		Me.NumeroFattura.Name = "NumeroFattura"
		Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NumeroFattura.Size = New System.Drawing.Size(182, 20)
		Me.NumeroFattura.TabIndex = 81
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(430, 442)
		Me.Command8.Margin = New System.Windows.Forms.Padding(2)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(92, 50)
		Me.Command8.TabIndex = 133
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Option12
		'
		Me.Option12.BackColor = System.Drawing.SystemColors.Control
		Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option12.Location = New System.Drawing.Point(519, 257)
		Me.Option12.Margin = New System.Windows.Forms.Padding(2)
		Me.Option12.Name = "Option12"
		Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option12.Size = New System.Drawing.Size(16, 18)
		Me.Option12.TabIndex = 129
		Me.Option12.TabStop = True
		Me.Option12.UseVisualStyleBackColor = False
		'
		'Option11
		'
		Me.Option11.BackColor = System.Drawing.SystemColors.Control
		Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option11.Location = New System.Drawing.Point(383, 257)
		Me.Option11.Margin = New System.Windows.Forms.Padding(2)
		Me.Option11.Name = "Option11"
		Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option11.Size = New System.Drawing.Size(16, 18)
		Me.Option11.TabIndex = 128
		Me.Option11.TabStop = True
		Me.Option11.UseVisualStyleBackColor = False
		'
		'Option10
		'
		Me.Option10.BackColor = System.Drawing.SystemColors.Control
		Me.Option10.Checked = True
		Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option10.Location = New System.Drawing.Point(210, 257)
		Me.Option10.Margin = New System.Windows.Forms.Padding(2)
		Me.Option10.Name = "Option10"
		Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option10.Size = New System.Drawing.Size(16, 18)
		Me.Option10.TabIndex = 127
		Me.Option10.TabStop = True
		Me.Option10.UseVisualStyleBackColor = False
		'
		'DataTransazione
		'
		Me.DataTransazione.AcceptsReturn = True
		Me.DataTransazione.BackColor = System.Drawing.SystemColors.Window
		Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataTransazione.Location = New System.Drawing.Point(543, 203)
		Me.DataTransazione.Margin = New System.Windows.Forms.Padding(2)
		Me.DataTransazione.MaxLength = 0
		Me.DataTransazione.Name = "DataTransazione"
		Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataTransazione.Size = New System.Drawing.Size(101, 20)
		Me.DataTransazione.TabIndex = 84
		'
		'Titolo
		'
		Me.Titolo.AcceptsReturn = True
		Me.Titolo.BackColor = System.Drawing.SystemColors.Window
		Me.Titolo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Titolo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Titolo.Location = New System.Drawing.Point(113, 84)
		Me.Titolo.Margin = New System.Windows.Forms.Padding(2)
		Me.Titolo.MaxLength = 60
		Me.Titolo.Name = "Titolo"
		Me.Titolo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Titolo.Size = New System.Drawing.Size(348, 20)
		Me.Titolo.TabIndex = 75
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(521, 442)
		Me.Command2.Margin = New System.Windows.Forms.Padding(2)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(92, 50)
		Me.Command2.TabIndex = 123
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(612, 388)
		Me.Command1.Margin = New System.Windows.Forms.Padding(2)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(92, 50)
		Me.Command1.TabIndex = 122
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.Command1.Visible = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(612, 442)
		Me.Command4.Margin = New System.Windows.Forms.Padding(2)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(92, 50)
		Me.Command4.TabIndex = 121
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'QuotaAmm
		'
		Me.QuotaAmm.AcceptsReturn = True
		Me.QuotaAmm.BackColor = System.Drawing.SystemColors.Window
		Me.QuotaAmm.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.QuotaAmm.ForeColor = System.Drawing.SystemColors.WindowText
		Me.QuotaAmm.Location = New System.Drawing.Point(423, 380)
		Me.QuotaAmm.Margin = New System.Windows.Forms.Padding(2)
		Me.QuotaAmm.MaxLength = 0
		Me.QuotaAmm.Name = "QuotaAmm"
		Me.QuotaAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.QuotaAmm.Size = New System.Drawing.Size(80, 20)
		Me.QuotaAmm.TabIndex = 94
		Me.QuotaAmm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Prezzo
		'
		Me.Prezzo.AcceptsReturn = True
		Me.Prezzo.BackColor = System.Drawing.SystemColors.Window
		Me.Prezzo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Prezzo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Prezzo.Location = New System.Drawing.Point(76, 382)
		Me.Prezzo.Margin = New System.Windows.Forms.Padding(2)
		Me.Prezzo.MaxLength = 0
		Me.Prezzo.Name = "Prezzo"
		Me.Prezzo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Prezzo.Size = New System.Drawing.Size(82, 20)
		Me.Prezzo.TabIndex = 91
		Me.Prezzo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'N_pn
		'
		Me.N_pn.AcceptsReturn = True
		Me.N_pn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.N_pn.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.N_pn.ForeColor = System.Drawing.SystemColors.WindowText
		Me.N_pn.Location = New System.Drawing.Point(79, 469)
		Me.N_pn.Margin = New System.Windows.Forms.Padding(2)
		Me.N_pn.MaxLength = 0
		Me.N_pn.Name = "N_pn"
		Me.N_pn.ReadOnly = True
		Me.N_pn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.N_pn.Size = New System.Drawing.Size(93, 20)
		Me.N_pn.TabIndex = 118
		Me.N_pn.TabStop = False
		'
		'Euro
		'
		Me.Euro.AcceptsReturn = True
		Me.Euro.BackColor = System.Drawing.Color.White
		Me.Euro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Euro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Euro.Location = New System.Drawing.Point(337, 381)
		Me.Euro.Margin = New System.Windows.Forms.Padding(2)
		Me.Euro.MaxLength = 0
		Me.Euro.Name = "Euro"
		Me.Euro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Euro.Size = New System.Drawing.Size(82, 20)
		Me.Euro.TabIndex = 93
		Me.Euro.TabStop = False
		Me.Euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Importo
		'
		Me.Importo.AcceptsReturn = True
		Me.Importo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Importo.Location = New System.Drawing.Point(249, 382)
		Me.Importo.Margin = New System.Windows.Forms.Padding(2)
		Me.Importo.MaxLength = 0
		Me.Importo.Name = "Importo"
		Me.Importo.ReadOnly = True
		Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Importo.Size = New System.Drawing.Size(82, 20)
		Me.Importo.TabIndex = 112
		Me.Importo.TabStop = False
		Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'QuotaAmmAcc
		'
		Me.QuotaAmmAcc.AcceptsReturn = True
		Me.QuotaAmmAcc.BackColor = System.Drawing.SystemColors.Window
		Me.QuotaAmmAcc.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.QuotaAmmAcc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.QuotaAmmAcc.Location = New System.Drawing.Point(503, 380)
		Me.QuotaAmmAcc.Margin = New System.Windows.Forms.Padding(2)
		Me.QuotaAmmAcc.MaxLength = 0
		Me.QuotaAmmAcc.Name = "QuotaAmmAcc"
		Me.QuotaAmmAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.QuotaAmmAcc.Size = New System.Drawing.Size(80, 20)
		Me.QuotaAmmAcc.TabIndex = 95
		Me.QuotaAmmAcc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Quantita
		'
		Me.Quantita.AcceptsReturn = True
		Me.Quantita.BackColor = System.Drawing.SystemColors.Window
		Me.Quantita.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Quantita.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Quantita.Location = New System.Drawing.Point(162, 382)
		Me.Quantita.Margin = New System.Windows.Forms.Padding(2)
		Me.Quantita.MaxLength = 0
		Me.Quantita.Name = "Quantita"
		Me.Quantita.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Quantita.Size = New System.Drawing.Size(82, 20)
		Me.Quantita.TabIndex = 92
		Me.Quantita.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Descrizione
		'
		Me.Descrizione.AcceptsReturn = True
		Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
		Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Descrizione.Location = New System.Drawing.Point(113, 33)
		Me.Descrizione.Margin = New System.Windows.Forms.Padding(2)
		Me.Descrizione.MaxLength = 255
		Me.Descrizione.Multiline = True
		Me.Descrizione.Name = "Descrizione"
		Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Descrizione.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.Descrizione.Size = New System.Drawing.Size(589, 50)
		Me.Descrizione.TabIndex = 74
		'
		'Marca
		'
		Me.Marca.AcceptsReturn = True
		Me.Marca.BackColor = System.Drawing.SystemColors.Window
		Me.Marca.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Marca.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Marca.Location = New System.Drawing.Point(113, 107)
		Me.Marca.Margin = New System.Windows.Forms.Padding(2)
		Me.Marca.MaxLength = 60
		Me.Marca.Name = "Marca"
		Me.Marca.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Marca.Size = New System.Drawing.Size(348, 20)
		Me.Marca.TabIndex = 76
		'
		'DataInstallazione
		'
		Me.DataInstallazione.AcceptsReturn = True
		Me.DataInstallazione.BackColor = System.Drawing.SystemColors.Window
		Me.DataInstallazione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInstallazione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInstallazione.Location = New System.Drawing.Point(113, 180)
		Me.DataInstallazione.Margin = New System.Windows.Forms.Padding(2)
		Me.DataInstallazione.MaxLength = 0
		Me.DataInstallazione.Name = "DataInstallazione"
		Me.DataInstallazione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInstallazione.Size = New System.Drawing.Size(92, 20)
		Me.DataInstallazione.TabIndex = 80
		'
		'DataAcquisto
		'
		Me.DataAcquisto.AcceptsReturn = True
		Me.DataAcquisto.BackColor = System.Drawing.SystemColors.Window
		Me.DataAcquisto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataAcquisto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataAcquisto.Location = New System.Drawing.Point(316, 203)
		Me.DataAcquisto.Margin = New System.Windows.Forms.Padding(2)
		Me.DataAcquisto.MaxLength = 0
		Me.DataAcquisto.Name = "DataAcquisto"
		Me.DataAcquisto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataAcquisto.Size = New System.Drawing.Size(103, 20)
		Me.DataAcquisto.TabIndex = 83
		'
		'DataInProcedura
		'
		Me.DataInProcedura.AcceptsReturn = True
		Me.DataInProcedura.BackColor = System.Drawing.SystemColors.Window
		Me.DataInProcedura.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInProcedura.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInProcedura.Location = New System.Drawing.Point(113, 203)
		Me.DataInProcedura.Margin = New System.Windows.Forms.Padding(2)
		Me.DataInProcedura.MaxLength = 0
		Me.DataInProcedura.Name = "DataInProcedura"
		Me.DataInProcedura.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInProcedura.Size = New System.Drawing.Size(92, 20)
		Me.DataInProcedura.TabIndex = 82
		'
		'N_Sede
		'
		Me.N_Sede.AcceptsReturn = True
		Me.N_Sede.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.N_Sede.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.N_Sede.ForeColor = System.Drawing.SystemColors.WindowText
		Me.N_Sede.Location = New System.Drawing.Point(249, 469)
		Me.N_Sede.Margin = New System.Windows.Forms.Padding(2)
		Me.N_Sede.MaxLength = 0
		Me.N_Sede.Name = "N_Sede"
		Me.N_Sede.ReadOnly = True
		Me.N_Sede.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.N_Sede.Size = New System.Drawing.Size(85, 20)
		Me.N_Sede.TabIndex = 97
		Me.N_Sede.TabStop = False
		'
		'DCStato
		'
		Me.DCStato.FormattingEnabled = True
		Me.DCStato.Location = New System.Drawing.Point(546, 106)
		Me.DCStato.Margin = New System.Windows.Forms.Padding(2)
		Me.DCStato.Name = "DCStato"
		Me.DCStato.Size = New System.Drawing.Size(156, 21)
		Me.DCStato.TabIndex = 77
		'
		'DCContatti
		'
		Me.DCContatti.FormattingEnabled = True
		Me.DCContatti.Location = New System.Drawing.Point(113, 130)
		Me.DCContatti.Margin = New System.Windows.Forms.Padding(2)
		Me.DCContatti.Name = "DCContatti"
		Me.DCContatti.Size = New System.Drawing.Size(462, 21)
		Me.DCContatti.TabIndex = 78
		'
		'DcProgettoL
		'
		Me.DcProgettoL.FormattingEnabled = True
		Me.DcProgettoL.Location = New System.Drawing.Point(112, 226)
		Me.DcProgettoL.Margin = New System.Windows.Forms.Padding(2)
		Me.DcProgettoL.Name = "DcProgettoL"
		Me.DcProgettoL.Size = New System.Drawing.Size(335, 21)
		Me.DcProgettoL.TabIndex = 85
		'
		'DCSede
		'
		Me.DCSede.FormattingEnabled = True
		Me.DCSede.Location = New System.Drawing.Point(515, 226)
		Me.DCSede.Margin = New System.Windows.Forms.Padding(2)
		Me.DCSede.Name = "DCSede"
		Me.DCSede.Size = New System.Drawing.Size(156, 21)
		Me.DCSede.TabIndex = 86
		'
		'DCConservazione
		'
		Me.DCConservazione.FormattingEnabled = True
		Me.DCConservazione.Location = New System.Drawing.Point(113, 155)
		Me.DCConservazione.Margin = New System.Windows.Forms.Padding(2)
		Me.DCConservazione.Name = "DCConservazione"
		Me.DCConservazione.Size = New System.Drawing.Size(442, 21)
		Me.DCConservazione.TabIndex = 79
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(112, 277)
		Me.DCBItem.Margin = New System.Windows.Forms.Padding(2)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(512, 21)
		Me.DCBItem.TabIndex = 87
		'
		'DcBItemFondo
		'
		Me.DcBItemFondo.FormattingEnabled = True
		Me.DcBItemFondo.Location = New System.Drawing.Point(112, 301)
		Me.DcBItemFondo.Margin = New System.Windows.Forms.Padding(2)
		Me.DcBItemFondo.Name = "DcBItemFondo"
		Me.DcBItemFondo.Size = New System.Drawing.Size(512, 21)
		Me.DcBItemFondo.TabIndex = 88
		'
		'DcBItemQuota
		'
		Me.DcBItemQuota.FormattingEnabled = True
		Me.DcBItemQuota.Location = New System.Drawing.Point(112, 325)
		Me.DcBItemQuota.Margin = New System.Windows.Forms.Padding(2)
		Me.DcBItemQuota.Name = "DcBItemQuota"
		Me.DcBItemQuota.Size = New System.Drawing.Size(512, 21)
		Me.DcBItemQuota.TabIndex = 89
		'
		'DCValute
		'
		Me.DCValute.FormattingEnabled = True
		Me.DCValute.Location = New System.Drawing.Point(5, 380)
		Me.DCValute.Margin = New System.Windows.Forms.Padding(2)
		Me.DCValute.Name = "DCValute"
		Me.DCValute.Size = New System.Drawing.Size(66, 21)
		Me.DCValute.TabIndex = 90
		'
		'DcProcAcq
		'
		Me.DcProcAcq.FormattingEnabled = True
		Me.DcProcAcq.Location = New System.Drawing.Point(133, 414)
		Me.DcProcAcq.Margin = New System.Windows.Forms.Padding(2)
		Me.DcProcAcq.Name = "DcProcAcq"
		Me.DcProcAcq.Size = New System.Drawing.Size(462, 21)
		Me.DcProcAcq.TabIndex = 135
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(2, 416)
		Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(127, 18)
		Me.Label6.TabIndex = 136
		Me.Label6.Text = "Purchase procedures"
		'
		'lblLabels0
		'
		Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels0.Location = New System.Drawing.Point(223, 184)
		Me.lblLabels0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels0.Name = "lblLabels0"
		Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels0.Size = New System.Drawing.Size(76, 14)
		Me.lblLabels0.TabIndex = 134
		Me.lblLabels0.Text = "Invoice Nr."
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.SystemColors.Control
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label25.Location = New System.Drawing.Point(121, 257)
		Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(100, 18)
		Me.Label25.TabIndex = 132
		Me.Label25.Text = "Digits - B.Items"
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label24.Location = New System.Drawing.Point(249, 257)
		Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(134, 18)
		Me.Label24.TabIndex = 131
		Me.Label24.Text = "Project A ----> Z"
		'
		'Label26
		'
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label26.Location = New System.Drawing.Point(412, 257)
		Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label26.Name = "Label26"
		Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label26.Size = New System.Drawing.Size(109, 18)
		Me.Label26.TabIndex = 130
		Me.Label26.Text = "Clear filters"
		'
		'lblLabels1
		'
		Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels1.Location = New System.Drawing.Point(446, 205)
		Me.lblLabels1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels1.Name = "lblLabels1"
		Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels1.Size = New System.Drawing.Size(91, 18)
		Me.lblLabels1.TabIndex = 126
		Me.lblLabels1.Text = "BK Date"
		Me.lblLabels1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'lblLabels2
		'
		Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels2.Location = New System.Drawing.Point(2, 88)
		Me.lblLabels2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels2.Name = "lblLabels2"
		Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels2.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels2.TabIndex = 125
		Me.lblLabels2.Text = "Short Name"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-120, -1)
		Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(954, 26)
		Me.Label21.TabIndex = 124
		Me.Label21.Text = "Fixed Assets - Insert"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels3
		'
		Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels3.Location = New System.Drawing.Point(423, 347)
		Me.lblLabels3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels3.Name = "lblLabels3"
		Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels3.Size = New System.Drawing.Size(80, 31)
		Me.lblLabels3.TabIndex = 120
		Me.lblLabels3.Text = "Depr. Rate"
		Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels4
		'
		Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels4.Location = New System.Drawing.Point(76, 365)
		Me.lblLabels4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels4.Name = "lblLabels4"
		Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels4.Size = New System.Drawing.Size(82, 14)
		Me.lblLabels4.TabIndex = 119
		Me.lblLabels4.Text = "Unit Price"
		Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblLabels5
		'
		Me.lblLabels5.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels5.Location = New System.Drawing.Point(2, 473)
		Me.lblLabels5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels5.Name = "lblLabels5"
		Me.lblLabels5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels5.Size = New System.Drawing.Size(84, 14)
		Me.lblLabels5.TabIndex = 117
		Me.lblLabels5.Text = "BK Number"
		'
		'lblLabels6
		'
		Me.lblLabels6.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels6.Location = New System.Drawing.Point(2, 160)
		Me.lblLabels6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels6.Name = "lblLabels6"
		Me.lblLabels6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels6.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels6.TabIndex = 116
		Me.lblLabels6.Text = "Conservation"
		'
		'lblLabels7
		'
		Me.lblLabels7.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels7.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels7.Location = New System.Drawing.Point(5, 330)
		Me.lblLabels7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels7.Name = "lblLabels7"
		Me.lblLabels7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels7.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels7.TabIndex = 115
		Me.lblLabels7.Text = "Depr. Rate"
		'
		'lblLabels8
		'
		Me.lblLabels8.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels8.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels8.Location = New System.Drawing.Point(5, 306)
		Me.lblLabels8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels8.Name = "lblLabels8"
		Me.lblLabels8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels8.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels8.TabIndex = 114
		Me.lblLabels8.Text = "Depr. Fund"
		'
		'lblLabels9
		'
		Me.lblLabels9.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels9.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels9.Location = New System.Drawing.Point(337, 364)
		Me.lblLabels9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels9.Name = "lblLabels9"
		Me.lblLabels9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels9.Size = New System.Drawing.Size(82, 14)
		Me.lblLabels9.TabIndex = 113
		Me.lblLabels9.Text = "Euro"
		Me.lblLabels9.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblLabels10
		'
		Me.lblLabels10.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels10.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels10.Location = New System.Drawing.Point(249, 365)
		Me.lblLabels10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels10.Name = "lblLabels10"
		Me.lblLabels10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels10.Size = New System.Drawing.Size(82, 14)
		Me.lblLabels10.TabIndex = 111
		Me.lblLabels10.Text = "Amount"
		Me.lblLabels10.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblLabels11
		'
		Me.lblLabels11.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels11.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels11.Location = New System.Drawing.Point(501, 347)
		Me.lblLabels11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels11.Name = "lblLabels11"
		Me.lblLabels11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels11.Size = New System.Drawing.Size(80, 31)
		Me.lblLabels11.TabIndex = 110
		Me.lblLabels11.Text = "Depreciation Fund"
		Me.lblLabels11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels12
		'
		Me.lblLabels12.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels12.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels12.Location = New System.Drawing.Point(162, 365)
		Me.lblLabels12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels12.Name = "lblLabels12"
		Me.lblLabels12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels12.Size = New System.Drawing.Size(82, 14)
		Me.lblLabels12.TabIndex = 109
		Me.lblLabels12.Text = "Quantity"
		Me.lblLabels12.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblLabels13
		'
		Me.lblLabels13.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels13.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels13.Location = New System.Drawing.Point(5, 364)
		Me.lblLabels13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels13.Name = "lblLabels13"
		Me.lblLabels13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels13.Size = New System.Drawing.Size(66, 14)
		Me.lblLabels13.TabIndex = 108
		Me.lblLabels13.Text = "Currency"
		Me.lblLabels13.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblLabels14
		'
		Me.lblLabels14.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels14.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels14.Location = New System.Drawing.Point(2, 33)
		Me.lblLabels14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels14.Name = "lblLabels14"
		Me.lblLabels14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels14.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels14.TabIndex = 107
		Me.lblLabels14.Text = "Description:"
		'
		'lblLabels15
		'
		Me.lblLabels15.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels15.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels15.Location = New System.Drawing.Point(2, 111)
		Me.lblLabels15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels15.Name = "lblLabels15"
		Me.lblLabels15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels15.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels15.TabIndex = 106
		Me.lblLabels15.Text = "Model"
		'
		'lblLabels16
		'
		Me.lblLabels16.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels16.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels16.Location = New System.Drawing.Point(2, 135)
		Me.lblLabels16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels16.Name = "lblLabels16"
		Me.lblLabels16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels16.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels16.TabIndex = 105
		Me.lblLabels16.Text = "Supplier"
		'
		'lblLabels17
		'
		Me.lblLabels17.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels17.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels17.Location = New System.Drawing.Point(5, 282)
		Me.lblLabels17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels17.Name = "lblLabels17"
		Me.lblLabels17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels17.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels17.TabIndex = 104
		Me.lblLabels17.Text = "Account"
		'
		'lblLabels18
		'
		Me.lblLabels18.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels18.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels18.Location = New System.Drawing.Point(2, 229)
		Me.lblLabels18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels18.Name = "lblLabels18"
		Me.lblLabels18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels18.Size = New System.Drawing.Size(109, 18)
		Me.lblLabels18.TabIndex = 103
		Me.lblLabels18.Text = "Project"
		'
		'lblLabels19
		'
		Me.lblLabels19.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels19.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels19.Location = New System.Drawing.Point(2, 184)
		Me.lblLabels19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels19.Name = "lblLabels19"
		Me.lblLabels19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels19.Size = New System.Drawing.Size(109, 14)
		Me.lblLabels19.TabIndex = 102
		Me.lblLabels19.Text = "Inv. Date"
		'
		'lblLabels20
		'
		Me.lblLabels20.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels20.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels20.Location = New System.Drawing.Point(207, 205)
		Me.lblLabels20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels20.Name = "lblLabels20"
		Me.lblLabels20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels20.Size = New System.Drawing.Size(105, 18)
		Me.lblLabels20.TabIndex = 101
		Me.lblLabels20.Text = "Purchase Date"
		Me.lblLabels20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'lblLabels21
		'
		Me.lblLabels21.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels21.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels21.Location = New System.Drawing.Point(2, 205)
		Me.lblLabels21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels21.Name = "lblLabels21"
		Me.lblLabels21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels21.Size = New System.Drawing.Size(120, 18)
		Me.lblLabels21.TabIndex = 100
		Me.lblLabels21.Text = "Start Procedure"
		'
		'lblLabels22
		'
		Me.lblLabels22.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels22.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels22.Location = New System.Drawing.Point(473, 231)
		Me.lblLabels22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels22.Name = "lblLabels22"
		Me.lblLabels22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels22.Size = New System.Drawing.Size(39, 14)
		Me.lblLabels22.TabIndex = 99
		Me.lblLabels22.Text = "Field"
		'
		'lblLabels23
		'
		Me.lblLabels23.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels23.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels23.Location = New System.Drawing.Point(465, 111)
		Me.lblLabels23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels23.Name = "lblLabels23"
		Me.lblLabels23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels23.Size = New System.Drawing.Size(77, 14)
		Me.lblLabels23.TabIndex = 98
		Me.lblLabels23.Text = "Origin"
		'
		'lblLabels24
		'
		Me.lblLabels24.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels24.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels24.Location = New System.Drawing.Point(176, 473)
		Me.lblLabels24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels24.Name = "lblLabels24"
		Me.lblLabels24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels24.Size = New System.Drawing.Size(66, 14)
		Me.lblLabels24.TabIndex = 96
		Me.lblLabels24.Text = "Branch"
		'
		'CespitiInserimento
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(715, 503)
		Me.Controls.Add(Me.Option10)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.NumeroFattura)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.Option12)
		Me.Controls.Add(Me.Option11)
		Me.Controls.Add(Me.DataTransazione)
		Me.Controls.Add(Me.Titolo)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.QuotaAmm)
		Me.Controls.Add(Me.Prezzo)
		Me.Controls.Add(Me.N_pn)
		Me.Controls.Add(Me.Euro)
		Me.Controls.Add(Me.Importo)
		Me.Controls.Add(Me.QuotaAmmAcc)
		Me.Controls.Add(Me.Quantita)
		Me.Controls.Add(Me.Descrizione)
		Me.Controls.Add(Me.Marca)
		Me.Controls.Add(Me.DataInstallazione)
		Me.Controls.Add(Me.DataAcquisto)
		Me.Controls.Add(Me.DataInProcedura)
		Me.Controls.Add(Me.N_Sede)
		Me.Controls.Add(Me.DCStato)
		Me.Controls.Add(Me.DCContatti)
		Me.Controls.Add(Me.DcProgettoL)
		Me.Controls.Add(Me.DCSede)
		Me.Controls.Add(Me.DCConservazione)
		Me.Controls.Add(Me.DCBItem)
		Me.Controls.Add(Me.DcBItemFondo)
		Me.Controls.Add(Me.DcBItemQuota)
		Me.Controls.Add(Me.DCValute)
		Me.Controls.Add(Me.DcProcAcq)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.lblLabels0)
		Me.Controls.Add(Me.Label25)
		Me.Controls.Add(Me.Label24)
		Me.Controls.Add(Me.Label26)
		Me.Controls.Add(Me.lblLabels1)
		Me.Controls.Add(Me.lblLabels2)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.lblLabels3)
		Me.Controls.Add(Me.lblLabels4)
		Me.Controls.Add(Me.lblLabels5)
		Me.Controls.Add(Me.lblLabels6)
		Me.Controls.Add(Me.lblLabels7)
		Me.Controls.Add(Me.lblLabels8)
		Me.Controls.Add(Me.lblLabels9)
		Me.Controls.Add(Me.lblLabels10)
		Me.Controls.Add(Me.lblLabels11)
		Me.Controls.Add(Me.lblLabels12)
		Me.Controls.Add(Me.lblLabels13)
		Me.Controls.Add(Me.lblLabels14)
		Me.Controls.Add(Me.lblLabels15)
		Me.Controls.Add(Me.lblLabels16)
		Me.Controls.Add(Me.lblLabels17)
		Me.Controls.Add(Me.lblLabels18)
		Me.Controls.Add(Me.lblLabels19)
		Me.Controls.Add(Me.lblLabels20)
		Me.Controls.Add(Me.lblLabels21)
		Me.Controls.Add(Me.lblLabels22)
		Me.Controls.Add(Me.lblLabels23)
		Me.Controls.Add(Me.lblLabels24)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(73, 22)
		Me.Margin = New System.Windows.Forms.Padding(2)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CespitiInserimento"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Assets"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
