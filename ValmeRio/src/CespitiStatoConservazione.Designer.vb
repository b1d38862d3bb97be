<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CespitiStatoConservazione
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        Call MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CespitiStatoConservazione))
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.NumeroFattura = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataTransazione = New System.Windows.Forms.TextBox()
        Me.Titolo = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.QuotaAmm = New System.Windows.Forms.TextBox()
        Me.Prezzo = New System.Windows.Forms.TextBox()
        Me.N_pn = New System.Windows.Forms.TextBox()
        Me.Euro = New System.Windows.Forms.TextBox()
        Me.Importo = New System.Windows.Forms.TextBox()
        Me.QuotaAmmAcc = New System.Windows.Forms.TextBox()
        Me.Quantita = New System.Windows.Forms.TextBox()
        Me.Marca = New System.Windows.Forms.TextBox()
        Me.DataInstallazione = New System.Windows.Forms.TextBox()
        Me.DataAcquisto = New System.Windows.Forms.TextBox()
        Me.DataInProcedura = New System.Windows.Forms.TextBox()
        Me.N_Sede = New System.Windows.Forms.TextBox()
        Me.DCContatti = New System.Windows.Forms.ComboBox()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCConservazione = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.DcProcAcq = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblLabels0 = New System.Windows.Forms.Label()
        Me.lblLabels1 = New System.Windows.Forms.Label()
        Me.lblLabels2 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblLabels3 = New System.Windows.Forms.Label()
        Me.lblLabels4 = New System.Windows.Forms.Label()
        Me.lblLabels5 = New System.Windows.Forms.Label()
        Me.lblLabels6 = New System.Windows.Forms.Label()
        Me.lblLabels7 = New System.Windows.Forms.Label()
        Me.lblLabels8 = New System.Windows.Forms.Label()
        Me.lblLabels9 = New System.Windows.Forms.Label()
        Me.lblLabels10 = New System.Windows.Forms.Label()
        Me.lblLabels11 = New System.Windows.Forms.Label()
        Me.lblLabels12 = New System.Windows.Forms.Label()
        Me.lblLabels13 = New System.Windows.Forms.Label()
        Me.lblLabels14 = New System.Windows.Forms.Label()
        Me.lblLabels15 = New System.Windows.Forms.Label()
        Me.lblLabels16 = New System.Windows.Forms.Label()
        Me.lblLabels17 = New System.Windows.Forms.Label()
        Me.lblLabels18 = New System.Windows.Forms.Label()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.lblLabels19 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(4, -2)
        Me.ComboLingua.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(40, 21)
        Me.ComboLingua.TabIndex = 104
        Me.ComboLingua.Text = "IT"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(472, 359)
        Me.Command4.Margin = New System.Windows.Forms.Padding(2)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(92, 50)
        Me.Command4.TabIndex = 103
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(285, 359)
        Me.Command8.Margin = New System.Windows.Forms.Padding(2)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(92, 50)
        Me.Command8.TabIndex = 102
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'NumeroFattura
        '
        Me.NumeroFattura.AcceptsReturn = True
        Me.NumeroFattura.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroFattura.Location = New System.Drawing.Point(260, 112)
        Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(2)
        Me.NumeroFattura.MaxLength = 15
        Me.NumeroFattura.Name = "NumeroFattura"
        Me.NumeroFattura.ReadOnly = True
        Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFattura.Size = New System.Drawing.Size(190, 20)
        Me.NumeroFattura.TabIndex = 63
        '
        'DataTransazione
        '
        Me.DataTransazione.AcceptsReturn = True
        Me.DataTransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataTransazione.Location = New System.Drawing.Point(490, 164)
        Me.DataTransazione.Margin = New System.Windows.Forms.Padding(2)
        Me.DataTransazione.MaxLength = 0
        Me.DataTransazione.Name = "DataTransazione"
        Me.DataTransazione.ReadOnly = True
        Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataTransazione.Size = New System.Drawing.Size(73, 20)
        Me.DataTransazione.TabIndex = 66
        '
        'Titolo
        '
        Me.Titolo.AcceptsReturn = True
        Me.Titolo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Titolo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Titolo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Titolo.Location = New System.Drawing.Point(102, 35)
        Me.Titolo.Margin = New System.Windows.Forms.Padding(2)
        Me.Titolo.MaxLength = 60
        Me.Titolo.Name = "Titolo"
        Me.Titolo.ReadOnly = True
        Me.Titolo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Titolo.Size = New System.Drawing.Size(348, 20)
        Me.Titolo.TabIndex = 58
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(379, 359)
        Me.Command2.Margin = New System.Windows.Forms.Padding(2)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(92, 50)
        Me.Command2.TabIndex = 95
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'QuotaAmm
        '
        Me.QuotaAmm.AcceptsReturn = True
        Me.QuotaAmm.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QuotaAmm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaAmm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaAmm.Location = New System.Drawing.Point(436, 298)
        Me.QuotaAmm.Margin = New System.Windows.Forms.Padding(2)
        Me.QuotaAmm.MaxLength = 0
        Me.QuotaAmm.Name = "QuotaAmm"
        Me.QuotaAmm.ReadOnly = True
        Me.QuotaAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaAmm.Size = New System.Drawing.Size(61, 20)
        Me.QuotaAmm.TabIndex = 73
        Me.QuotaAmm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Prezzo
        '
        Me.Prezzo.AcceptsReturn = True
        Me.Prezzo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Prezzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Prezzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Prezzo.Location = New System.Drawing.Point(84, 298)
        Me.Prezzo.Margin = New System.Windows.Forms.Padding(2)
        Me.Prezzo.MaxLength = 0
        Me.Prezzo.Name = "Prezzo"
        Me.Prezzo.ReadOnly = True
        Me.Prezzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Prezzo.Size = New System.Drawing.Size(88, 20)
        Me.Prezzo.TabIndex = 70
        Me.Prezzo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'N_pn
        '
        Me.N_pn.AcceptsReturn = True
        Me.N_pn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.N_pn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_pn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_pn.Location = New System.Drawing.Point(41, 386)
        Me.N_pn.Margin = New System.Windows.Forms.Padding(2)
        Me.N_pn.MaxLength = 0
        Me.N_pn.Name = "N_pn"
        Me.N_pn.ReadOnly = True
        Me.N_pn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_pn.Size = New System.Drawing.Size(115, 20)
        Me.N_pn.TabIndex = 92
        Me.N_pn.TabStop = False
        '
        'Euro
        '
        Me.Euro.AcceptsReturn = True
        Me.Euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Euro.Location = New System.Drawing.Point(348, 298)
        Me.Euro.Margin = New System.Windows.Forms.Padding(2)
        Me.Euro.MaxLength = 0
        Me.Euro.Name = "Euro"
        Me.Euro.ReadOnly = True
        Me.Euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Euro.Size = New System.Drawing.Size(88, 20)
        Me.Euro.TabIndex = 72
        Me.Euro.TabStop = False
        Me.Euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Importo
        '
        Me.Importo.AcceptsReturn = True
        Me.Importo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importo.Location = New System.Drawing.Point(260, 298)
        Me.Importo.Margin = New System.Windows.Forms.Padding(2)
        Me.Importo.MaxLength = 0
        Me.Importo.Name = "Importo"
        Me.Importo.ReadOnly = True
        Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importo.Size = New System.Drawing.Size(88, 20)
        Me.Importo.TabIndex = 88
        Me.Importo.TabStop = False
        Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaAmmAcc
        '
        Me.QuotaAmmAcc.AcceptsReturn = True
        Me.QuotaAmmAcc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QuotaAmmAcc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaAmmAcc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaAmmAcc.Location = New System.Drawing.Point(497, 297)
        Me.QuotaAmmAcc.Margin = New System.Windows.Forms.Padding(2)
        Me.QuotaAmmAcc.MaxLength = 0
        Me.QuotaAmmAcc.Name = "QuotaAmmAcc"
        Me.QuotaAmmAcc.ReadOnly = True
        Me.QuotaAmmAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaAmmAcc.Size = New System.Drawing.Size(66, 20)
        Me.QuotaAmmAcc.TabIndex = 74
        Me.QuotaAmmAcc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quantita
        '
        Me.Quantita.AcceptsReturn = True
        Me.Quantita.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quantita.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quantita.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quantita.Location = New System.Drawing.Point(172, 298)
        Me.Quantita.Margin = New System.Windows.Forms.Padding(2)
        Me.Quantita.MaxLength = 0
        Me.Quantita.Name = "Quantita"
        Me.Quantita.ReadOnly = True
        Me.Quantita.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quantita.Size = New System.Drawing.Size(88, 20)
        Me.Quantita.TabIndex = 71
        Me.Quantita.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Marca
        '
        Me.Marca.AcceptsReturn = True
        Me.Marca.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Marca.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Marca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Marca.Location = New System.Drawing.Point(102, 60)
        Me.Marca.Margin = New System.Windows.Forms.Padding(2)
        Me.Marca.MaxLength = 60
        Me.Marca.Name = "Marca"
        Me.Marca.ReadOnly = True
        Me.Marca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Marca.Size = New System.Drawing.Size(348, 20)
        Me.Marca.TabIndex = 59
        '
        'DataInstallazione
        '
        Me.DataInstallazione.AcceptsReturn = True
        Me.DataInstallazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataInstallazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInstallazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInstallazione.Location = New System.Drawing.Point(102, 112)
        Me.DataInstallazione.Margin = New System.Windows.Forms.Padding(2)
        Me.DataInstallazione.MaxLength = 0
        Me.DataInstallazione.Name = "DataInstallazione"
        Me.DataInstallazione.ReadOnly = True
        Me.DataInstallazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInstallazione.Size = New System.Drawing.Size(73, 20)
        Me.DataInstallazione.TabIndex = 62
        '
        'DataAcquisto
        '
        Me.DataAcquisto.AcceptsReturn = True
        Me.DataAcquisto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataAcquisto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataAcquisto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataAcquisto.Location = New System.Drawing.Point(293, 164)
        Me.DataAcquisto.Margin = New System.Windows.Forms.Padding(2)
        Me.DataAcquisto.MaxLength = 0
        Me.DataAcquisto.Name = "DataAcquisto"
        Me.DataAcquisto.ReadOnly = True
        Me.DataAcquisto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataAcquisto.Size = New System.Drawing.Size(73, 20)
        Me.DataAcquisto.TabIndex = 65
        '
        'DataInProcedura
        '
        Me.DataInProcedura.AcceptsReturn = True
        Me.DataInProcedura.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataInProcedura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInProcedura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInProcedura.Location = New System.Drawing.Point(102, 164)
        Me.DataInProcedura.Margin = New System.Windows.Forms.Padding(2)
        Me.DataInProcedura.MaxLength = 0
        Me.DataInProcedura.Name = "DataInProcedura"
        Me.DataInProcedura.ReadOnly = True
        Me.DataInProcedura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInProcedura.Size = New System.Drawing.Size(73, 20)
        Me.DataInProcedura.TabIndex = 64
        '
        'N_Sede
        '
        Me.N_Sede.AcceptsReturn = True
        Me.N_Sede.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.N_Sede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Sede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Sede.Location = New System.Drawing.Point(160, 387)
        Me.N_Sede.Margin = New System.Windows.Forms.Padding(2)
        Me.N_Sede.MaxLength = 0
        Me.N_Sede.Name = "N_Sede"
        Me.N_Sede.ReadOnly = True
        Me.N_Sede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Sede.Size = New System.Drawing.Size(115, 20)
        Me.N_Sede.TabIndex = 76
        Me.N_Sede.TabStop = False
        '
        'DCContatti
        '
        Me.DCContatti.FormattingEnabled = True
        Me.DCContatti.Location = New System.Drawing.Point(102, 85)
        Me.DCContatti.Margin = New System.Windows.Forms.Padding(2)
        Me.DCContatti.Name = "DCContatti"
        Me.DCContatti.Size = New System.Drawing.Size(462, 21)
        Me.DCContatti.TabIndex = 60
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(102, 189)
        Me.DcProgettoL.Margin = New System.Windows.Forms.Padding(2)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(462, 21)
        Me.DcProgettoL.TabIndex = 67
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(102, 216)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(2)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(192, 21)
        Me.DCSede.TabIndex = 68
        '
        'DCConservazione
        '
        Me.DCConservazione.FormattingEnabled = True
        Me.DCConservazione.Location = New System.Drawing.Point(151, 330)
        Me.DCConservazione.Margin = New System.Windows.Forms.Padding(2)
        Me.DCConservazione.Name = "DCConservazione"
        Me.DCConservazione.Size = New System.Drawing.Size(413, 21)
        Me.DCConservazione.TabIndex = 61
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(15, 297)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(2)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(69, 21)
        Me.DCValute.TabIndex = 69
        '
        'DcProcAcq
        '
        Me.DcProcAcq.FormattingEnabled = True
        Me.DcProcAcq.Location = New System.Drawing.Point(102, 137)
        Me.DcProcAcq.Margin = New System.Windows.Forms.Padding(2)
        Me.DcProcAcq.Name = "DcProcAcq"
        Me.DcProcAcq.Size = New System.Drawing.Size(462, 21)
        Me.DcProcAcq.TabIndex = 100
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(1, 140)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(102, 18)
        Me.Label6.TabIndex = 101
        Me.Label6.Text = "Purchase procedures"
        '
        'lblLabels0
        '
        Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels0.Location = New System.Drawing.Point(177, 116)
        Me.lblLabels0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels0.Name = "lblLabels0"
        Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels0.Size = New System.Drawing.Size(76, 14)
        Me.lblLabels0.TabIndex = 99
        Me.lblLabels0.Text = "Invoice Nr."
        Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels1
        '
        Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels1.Location = New System.Drawing.Point(407, 167)
        Me.lblLabels1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels1.Name = "lblLabels1"
        Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels1.Size = New System.Drawing.Size(79, 14)
        Me.lblLabels1.TabIndex = 98
        Me.lblLabels1.Text = "BK Date"
        '
        'lblLabels2
        '
        Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels2.Location = New System.Drawing.Point(1, 39)
        Me.lblLabels2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels2.Name = "lblLabels2"
        Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels2.Size = New System.Drawing.Size(92, 14)
        Me.lblLabels2.TabIndex = 97
        Me.lblLabels2.Text = "Short Name"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-193, -2)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(954, 28)
        Me.Label21.TabIndex = 96
        Me.Label21.Text = "Fixed Assets - Operational Conditions"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels3
        '
        Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels3.Location = New System.Drawing.Point(436, 256)
        Me.lblLabels3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels3.Name = "lblLabels3"
        Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels3.Size = New System.Drawing.Size(61, 38)
        Me.lblLabels3.TabIndex = 94
        Me.lblLabels3.Text = "Depr. Rate"
        Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels4
        '
        Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels4.Location = New System.Drawing.Point(84, 280)
        Me.lblLabels4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels4.Name = "lblLabels4"
        Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels4.Size = New System.Drawing.Size(88, 14)
        Me.lblLabels4.TabIndex = 93
        Me.lblLabels4.Text = "Unit Price"
        Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels5
        '
        Me.lblLabels5.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels5.Location = New System.Drawing.Point(41, 370)
        Me.lblLabels5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels5.Name = "lblLabels5"
        Me.lblLabels5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels5.Size = New System.Drawing.Size(115, 14)
        Me.lblLabels5.TabIndex = 91
        Me.lblLabels5.Text = "BK Number"
        '
        'lblLabels6
        '
        Me.lblLabels6.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels6.Location = New System.Drawing.Point(12, 333)
        Me.lblLabels6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels6.Name = "lblLabels6"
        Me.lblLabels6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels6.Size = New System.Drawing.Size(135, 14)
        Me.lblLabels6.TabIndex = 90
        Me.lblLabels6.Text = "Operational Conditions"
        '
        'lblLabels7
        '
        Me.lblLabels7.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels7.Location = New System.Drawing.Point(348, 280)
        Me.lblLabels7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels7.Name = "lblLabels7"
        Me.lblLabels7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels7.Size = New System.Drawing.Size(88, 14)
        Me.lblLabels7.TabIndex = 89
        Me.lblLabels7.Text = "Euro"
        Me.lblLabels7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels8
        '
        Me.lblLabels8.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels8.Location = New System.Drawing.Point(260, 280)
        Me.lblLabels8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels8.Name = "lblLabels8"
        Me.lblLabels8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels8.Size = New System.Drawing.Size(88, 14)
        Me.lblLabels8.TabIndex = 87
        Me.lblLabels8.Text = "Amount"
        Me.lblLabels8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels9
        '
        Me.lblLabels9.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels9.Location = New System.Drawing.Point(497, 242)
        Me.lblLabels9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels9.Name = "lblLabels9"
        Me.lblLabels9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels9.Size = New System.Drawing.Size(67, 53)
        Me.lblLabels9.TabIndex = 86
        Me.lblLabels9.Text = "Depreciation Fund"
        Me.lblLabels9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels10
        '
        Me.lblLabels10.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels10.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels10.Location = New System.Drawing.Point(172, 280)
        Me.lblLabels10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels10.Name = "lblLabels10"
        Me.lblLabels10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels10.Size = New System.Drawing.Size(88, 14)
        Me.lblLabels10.TabIndex = 85
        Me.lblLabels10.Text = "Quantity"
        Me.lblLabels10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels11
        '
        Me.lblLabels11.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels11.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels11.Location = New System.Drawing.Point(15, 280)
        Me.lblLabels11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels11.Name = "lblLabels11"
        Me.lblLabels11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels11.Size = New System.Drawing.Size(69, 14)
        Me.lblLabels11.TabIndex = 84
        Me.lblLabels11.Text = "Currency"
        Me.lblLabels11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels12
        '
        Me.lblLabels12.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels12.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels12.Location = New System.Drawing.Point(1, 64)
        Me.lblLabels12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels12.Name = "lblLabels12"
        Me.lblLabels12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels12.Size = New System.Drawing.Size(92, 14)
        Me.lblLabels12.TabIndex = 83
        Me.lblLabels12.Text = "Model"
        '
        'lblLabels13
        '
        Me.lblLabels13.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels13.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels13.Location = New System.Drawing.Point(1, 90)
        Me.lblLabels13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels13.Name = "lblLabels13"
        Me.lblLabels13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels13.Size = New System.Drawing.Size(92, 14)
        Me.lblLabels13.TabIndex = 82
        Me.lblLabels13.Text = "Supplier"
        '
        'lblLabels14
        '
        Me.lblLabels14.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels14.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels14.Location = New System.Drawing.Point(1, 192)
        Me.lblLabels14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels14.Name = "lblLabels14"
        Me.lblLabels14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels14.Size = New System.Drawing.Size(92, 18)
        Me.lblLabels14.TabIndex = 81
        Me.lblLabels14.Text = "Project"
        '
        'lblLabels15
        '
        Me.lblLabels15.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels15.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels15.Location = New System.Drawing.Point(1, 116)
        Me.lblLabels15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels15.Name = "lblLabels15"
        Me.lblLabels15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels15.Size = New System.Drawing.Size(92, 14)
        Me.lblLabels15.TabIndex = 80
        Me.lblLabels15.Text = "Inv. Date"
        '
        'lblLabels16
        '
        Me.lblLabels16.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels16.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels16.Location = New System.Drawing.Point(184, 167)
        Me.lblLabels16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels16.Name = "lblLabels16"
        Me.lblLabels16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels16.Size = New System.Drawing.Size(105, 14)
        Me.lblLabels16.TabIndex = 79
        Me.lblLabels16.Text = "Purchase Date"
        Me.lblLabels16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels17
        '
        Me.lblLabels17.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels17.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels17.Location = New System.Drawing.Point(1, 167)
        Me.lblLabels17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels17.Name = "lblLabels17"
        Me.lblLabels17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels17.Size = New System.Drawing.Size(92, 14)
        Me.lblLabels17.TabIndex = 78
        Me.lblLabels17.Text = "Start Procedure"
        '
        'lblLabels18
        '
        Me.lblLabels18.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels18.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels18.Location = New System.Drawing.Point(1, 221)
        Me.lblLabels18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels18.Name = "lblLabels18"
        Me.lblLabels18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels18.Size = New System.Drawing.Size(92, 14)
        Me.lblLabels18.TabIndex = 77
        Me.lblLabels18.Text = "Field"
        '
        'lblLabels19
        '
        Me.lblLabels19.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels19.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels19.Location = New System.Drawing.Point(160, 372)
        Me.lblLabels19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels19.Name = "lblLabels19"
        Me.lblLabels19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels19.Size = New System.Drawing.Size(114, 14)
        Me.lblLabels19.TabIndex = 75
        Me.lblLabels19.Text = "Branch"
        Me.lblLabels19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CespitiStatoConservazione
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(569, 420)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.NumeroFattura)
        Me.Controls.Add(Me.DataTransazione)
        Me.Controls.Add(Me.Titolo)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.QuotaAmm)
        Me.Controls.Add(Me.Prezzo)
        Me.Controls.Add(Me.N_pn)
        Me.Controls.Add(Me.Euro)
        Me.Controls.Add(Me.Importo)
        Me.Controls.Add(Me.QuotaAmmAcc)
        Me.Controls.Add(Me.Quantita)
        Me.Controls.Add(Me.Marca)
        Me.Controls.Add(Me.DataInstallazione)
        Me.Controls.Add(Me.DataAcquisto)
        Me.Controls.Add(Me.DataInProcedura)
        Me.Controls.Add(Me.N_Sede)
        Me.Controls.Add(Me.DCContatti)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.DCConservazione)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.DcProcAcq)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblLabels0)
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
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(73, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CespitiStatoConservazione"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assets"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    Public WithEvents Titolo As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents QuotaAmm As System.Windows.Forms.TextBox
    Public WithEvents Prezzo As System.Windows.Forms.TextBox
    Public WithEvents N_pn As System.Windows.Forms.TextBox
    Public WithEvents Euro As System.Windows.Forms.TextBox
    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents QuotaAmmAcc As System.Windows.Forms.TextBox
    Public WithEvents Quantita As System.Windows.Forms.TextBox
    Public WithEvents Marca As System.Windows.Forms.TextBox
    Public WithEvents DataInstallazione As System.Windows.Forms.TextBox
    Public WithEvents DataAcquisto As System.Windows.Forms.TextBox
    Public WithEvents DataInProcedura As System.Windows.Forms.TextBox
    Public WithEvents N_Sede As System.Windows.Forms.TextBox
    Public WithEvents DCContatti As System.Windows.Forms.ComboBox
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DCConservazione As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents DcProcAcq As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents lblLabels0 As System.Windows.Forms.Label
    Public WithEvents lblLabels1 As System.Windows.Forms.Label
    Public WithEvents lblLabels2 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents lblLabels3 As System.Windows.Forms.Label
    Public WithEvents lblLabels4 As System.Windows.Forms.Label
    Public WithEvents lblLabels5 As System.Windows.Forms.Label
    Public WithEvents lblLabels6 As System.Windows.Forms.Label
    Public WithEvents lblLabels7 As System.Windows.Forms.Label
    Public WithEvents lblLabels8 As System.Windows.Forms.Label
    Public WithEvents lblLabels9 As System.Windows.Forms.Label
    Public WithEvents lblLabels10 As System.Windows.Forms.Label
    Public WithEvents lblLabels11 As System.Windows.Forms.Label
    Public WithEvents lblLabels12 As System.Windows.Forms.Label
    Public WithEvents lblLabels13 As System.Windows.Forms.Label
    Public WithEvents lblLabels14 As System.Windows.Forms.Label
    Public WithEvents lblLabels15 As System.Windows.Forms.Label
    Public WithEvents lblLabels16 As System.Windows.Forms.Label
    Public WithEvents lblLabels17 As System.Windows.Forms.Label
    Public WithEvents lblLabels18 As System.Windows.Forms.Label


    Public WithEvents CommonDialog1Print As PrintDialog
    Public WithEvents CommonDialog1 As OpenFileDialog
    Public WithEvents CommonDialog1Save As SaveFileDialog
    Public WithEvents CommonDialog1Font As FontDialog
    Public WithEvents CommonDialog1Color As ColorDialog
    Public WithEvents lblLabels19 As Label
#End Region
End Class
