<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDatiAzienda
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Web As System.Windows.Forms.TextBox
	Public WithEvents Numerofax As System.Windows.Forms.TextBox
	Public WithEvents Indirizzopostaelettronica As System.Windows.Forms.TextBox
	Public WithEvents telefonoufficio As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents ComboFattura As System.Windows.Forms.ComboBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents p_iva As System.Windows.Forms.TextBox
	Public WithEvents NomeSocietà As System.Windows.Forms.TextBox
	Public WithEvents Indirizzo As System.Windows.Forms.TextBox
	Public WithEvents Cap As System.Windows.Forms.TextBox
	Public WithEvents statooprovincia As System.Windows.Forms.TextBox
	Public WithEvents Codice_fiscale As System.Windows.Forms.TextBox
	Public WithEvents IdContatto As System.Windows.Forms.TextBox
	Public WithEvents DcStati As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DCPagamento2 As System.Windows.Forms.ComboBox
	Public WithEvents DCPagamento1 As System.Windows.Forms.ComboBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents lblLabels0 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDatiAzienda))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Web = New System.Windows.Forms.TextBox()
        Me.Numerofax = New System.Windows.Forms.TextBox()
        Me.Indirizzopostaelettronica = New System.Windows.Forms.TextBox()
        Me.telefonoufficio = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.ComboFattura = New System.Windows.Forms.ComboBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.p_iva = New System.Windows.Forms.TextBox()
        Me.NomeSocietà = New System.Windows.Forms.TextBox()
        Me.Indirizzo = New System.Windows.Forms.TextBox()
        Me.Cap = New System.Windows.Forms.TextBox()
        Me.statooprovincia = New System.Windows.Forms.TextBox()
        Me.Codice_fiscale = New System.Windows.Forms.TextBox()
        Me.IdContatto = New System.Windows.Forms.TextBox()
        Me.DcStati = New System.Windows.Forms.ComboBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.DCPagamento2 = New System.Windows.Forms.ComboBox()
        Me.DCPagamento1 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblLabels0 = New System.Windows.Forms.Label()
        Me.IdentificativoCBI = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.EnteCBI = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Web
        '
        Me.Web.AcceptsReturn = True
        Me.Web.BackColor = System.Drawing.SystemColors.Window
        Me.Web.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Web.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Web.Location = New System.Drawing.Point(450, 247)
        Me.Web.MaxLength = 0
        Me.Web.Name = "Web"
        Me.Web.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Web.Size = New System.Drawing.Size(225, 20)
        Me.Web.TabIndex = 12
        '
        'Numerofax
        '
        Me.Numerofax.AcceptsReturn = True
        Me.Numerofax.BackColor = System.Drawing.SystemColors.Window
        Me.Numerofax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerofax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerofax.Location = New System.Drawing.Point(450, 226)
        Me.Numerofax.MaxLength = 0
        Me.Numerofax.Name = "Numerofax"
        Me.Numerofax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerofax.Size = New System.Drawing.Size(225, 20)
        Me.Numerofax.TabIndex = 10
        '
        'Indirizzopostaelettronica
        '
        Me.Indirizzopostaelettronica.AcceptsReturn = True
        Me.Indirizzopostaelettronica.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzopostaelettronica.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzopostaelettronica.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzopostaelettronica.Location = New System.Drawing.Point(105, 247)
        Me.Indirizzopostaelettronica.MaxLength = 0
        Me.Indirizzopostaelettronica.Name = "Indirizzopostaelettronica"
        Me.Indirizzopostaelettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzopostaelettronica.Size = New System.Drawing.Size(225, 20)
        Me.Indirizzopostaelettronica.TabIndex = 11
        '
        'telefonoufficio
        '
        Me.telefonoufficio.AcceptsReturn = True
        Me.telefonoufficio.BackColor = System.Drawing.SystemColors.Window
        Me.telefonoufficio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.telefonoufficio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.telefonoufficio.Location = New System.Drawing.Point(105, 226)
        Me.telefonoufficio.MaxLength = 0
        Me.telefonoufficio.Name = "telefonoufficio"
        Me.telefonoufficio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.telefonoufficio.Size = New System.Drawing.Size(225, 20)
        Me.telefonoufficio.TabIndex = 9
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(601, 312)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(177, 65)
        Me.Command4.TabIndex = 22
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Image = CType(resources.GetObject("CmdCancel.Image"), System.Drawing.Image)
        Me.CmdCancel.Location = New System.Drawing.Point(417, 312)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(177, 65)
        Me.CmdCancel.TabIndex = 21
        Me.CmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'ComboFattura
        '
        Me.ComboFattura.BackColor = System.Drawing.SystemColors.Window
        Me.ComboFattura.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboFattura.Location = New System.Drawing.Point(138, 118)
        Me.ComboFattura.Name = "ComboFattura"
        Me.ComboFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboFattura.Size = New System.Drawing.Size(313, 21)
        Me.ComboFattura.TabIndex = 6
        Me.ComboFattura.TabStop = False
        Me.ComboFattura.Visible = False
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(224, 323)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(17, 17)
        Me.Check1.TabIndex = 46
        Me.Check1.UseVisualStyleBackColor = False
        '
        'p_iva
        '
        Me.p_iva.AcceptsReturn = True
        Me.p_iva.BackColor = System.Drawing.SystemColors.Window
        Me.p_iva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.p_iva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.p_iva.Location = New System.Drawing.Point(105, 205)
        Me.p_iva.MaxLength = 0
        Me.p_iva.Name = "p_iva"
        Me.p_iva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.p_iva.Size = New System.Drawing.Size(225, 20)
        Me.p_iva.TabIndex = 8
        '
        'NomeSocietà
        '
        Me.NomeSocietà.AcceptsReturn = True
        Me.NomeSocietà.BackColor = System.Drawing.SystemColors.Window
        Me.NomeSocietà.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeSocietà.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeSocietà.Location = New System.Drawing.Point(89, 33)
        Me.NomeSocietà.MaxLength = 0
        Me.NomeSocietà.Name = "NomeSocietà"
        Me.NomeSocietà.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeSocietà.Size = New System.Drawing.Size(385, 20)
        Me.NomeSocietà.TabIndex = 0
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(89, 54)
        Me.Indirizzo.MaxLength = 0
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzo.Size = New System.Drawing.Size(385, 20)
        Me.Indirizzo.TabIndex = 1
        '
        'Cap
        '
        Me.Cap.AcceptsReturn = True
        Me.Cap.BackColor = System.Drawing.SystemColors.Window
        Me.Cap.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cap.Location = New System.Drawing.Point(89, 75)
        Me.Cap.MaxLength = 0
        Me.Cap.Name = "Cap"
        Me.Cap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cap.Size = New System.Drawing.Size(73, 20)
        Me.Cap.TabIndex = 2
        '
        'statooprovincia
        '
        Me.statooprovincia.AcceptsReturn = True
        Me.statooprovincia.BackColor = System.Drawing.Color.White
        Me.statooprovincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.statooprovincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.statooprovincia.Location = New System.Drawing.Point(585, 75)
        Me.statooprovincia.MaxLength = 0
        Me.statooprovincia.Name = "statooprovincia"
        Me.statooprovincia.ReadOnly = True
        Me.statooprovincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.statooprovincia.Size = New System.Drawing.Size(33, 20)
        Me.statooprovincia.TabIndex = 4
        Me.statooprovincia.TabStop = False
        '
        'Codice_fiscale
        '
        Me.Codice_fiscale.AcceptsReturn = True
        Me.Codice_fiscale.BackColor = System.Drawing.SystemColors.Window
        Me.Codice_fiscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Codice_fiscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Codice_fiscale.Location = New System.Drawing.Point(105, 184)
        Me.Codice_fiscale.MaxLength = 16
        Me.Codice_fiscale.Name = "Codice_fiscale"
        Me.Codice_fiscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Codice_fiscale.Size = New System.Drawing.Size(225, 20)
        Me.Codice_fiscale.TabIndex = 7
        '
        'IdContatto
        '
        Me.IdContatto.AcceptsReturn = True
        Me.IdContatto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.IdContatto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdContatto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdContatto.Location = New System.Drawing.Point(705, 36)
        Me.IdContatto.MaxLength = 0
        Me.IdContatto.Name = "IdContatto"
        Me.IdContatto.ReadOnly = True
        Me.IdContatto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdContatto.Size = New System.Drawing.Size(73, 20)
        Me.IdContatto.TabIndex = 26
        Me.IdContatto.TabStop = False
        Me.IdContatto.Visible = False
        '
        'DcStati
        '
        Me.DcStati.FormattingEnabled = True
        Me.DcStati.Location = New System.Drawing.Point(89, 96)
        Me.DcStati.Name = "DcStati"
        Me.DcStati.Size = New System.Drawing.Size(161, 21)
        Me.DcStati.TabIndex = 27
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(248, 75)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(273, 21)
        Me.DataCombo1.TabIndex = 3
        '
        'DCPagamento2
        '
        Me.DCPagamento2.FormattingEnabled = True
        Me.DCPagamento2.Location = New System.Drawing.Point(138, 162)
        Me.DCPagamento2.Name = "DCPagamento2"
        Me.DCPagamento2.Size = New System.Drawing.Size(456, 21)
        Me.DCPagamento2.TabIndex = 52
        '
        'DCPagamento1
        '
        Me.DCPagamento1.FormattingEnabled = True
        Me.DCPagamento1.Location = New System.Drawing.Point(138, 140)
        Me.DCPagamento1.Name = "DCPagamento1"
        Me.DCPagamento1.Size = New System.Drawing.Size(456, 21)
        Me.DCPagamento1.TabIndex = 53
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(345, 250)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(105, 15)
        Me.Label13.TabIndex = 51
        Me.Label13.Text = "Web"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(0, 229)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(83, 15)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "Phone"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(345, 229)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(105, 15)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Fax number"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(0, 250)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(83, 15)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "E-Mail"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(0, 143)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(105, 15)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "Terms of Collection"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(0, 208)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(83, 15)
        Me.Label24.TabIndex = 45
        Me.Label24.Text = "VAT Number"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(0, 165)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(117, 15)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Terms of Payment"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(83, 15)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Company Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(83, 15)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Address"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(0, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(83, 15)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Zip Code"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(176, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(66, 15)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Town"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(552, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(33, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Distr"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(0, 99)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(83, 15)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Country"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(0, 121)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(83, 15)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Kind of Invoice"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Visible = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(0, 187)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(83, 15)
        Me.Label23.TabIndex = 36
        Me.Label23.Text = "Tax Code"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-1, 1)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(809, 29)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "General Information"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels0
        '
        Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels0.Location = New System.Drawing.Point(0, 324)
        Me.lblLabels0.Name = "lblLabels0"
        Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels0.Size = New System.Drawing.Size(217, 15)
        Me.lblLabels0.TabIndex = 23
        Me.lblLabels0.Text = "Print Invoice on Module"
        '
        'IdentificativoCBI
        '
        Me.IdentificativoCBI.AcceptsReturn = True
        Me.IdentificativoCBI.BackColor = System.Drawing.SystemColors.Window
        Me.IdentificativoCBI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdentificativoCBI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdentificativoCBI.Location = New System.Drawing.Point(105, 268)
        Me.IdentificativoCBI.MaxLength = 50
        Me.IdentificativoCBI.Name = "IdentificativoCBI"
        Me.IdentificativoCBI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdentificativoCBI.Size = New System.Drawing.Size(225, 20)
        Me.IdentificativoCBI.TabIndex = 54
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(0, 271)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(105, 15)
        Me.Label14.TabIndex = 55
        Me.Label14.Text = "CBI identifier"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EnteCBI
        '
        Me.EnteCBI.AcceptsReturn = True
        Me.EnteCBI.BackColor = System.Drawing.SystemColors.Window
        Me.EnteCBI.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EnteCBI.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EnteCBI.Location = New System.Drawing.Point(450, 268)
        Me.EnteCBI.MaxLength = 50
        Me.EnteCBI.Name = "EnteCBI"
        Me.EnteCBI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EnteCBI.Size = New System.Drawing.Size(225, 20)
        Me.EnteCBI.TabIndex = 56
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(345, 271)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(105, 15)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "Identification CBI"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmDatiAzienda
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 388)
        Me.Controls.Add(Me.EnteCBI)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.IdentificativoCBI)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Web)
        Me.Controls.Add(Me.Numerofax)
        Me.Controls.Add(Me.Indirizzopostaelettronica)
        Me.Controls.Add(Me.telefonoufficio)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.ComboFattura)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.p_iva)
        Me.Controls.Add(Me.NomeSocietà)
        Me.Controls.Add(Me.Indirizzo)
        Me.Controls.Add(Me.Cap)
        Me.Controls.Add(Me.statooprovincia)
        Me.Controls.Add(Me.Codice_fiscale)
        Me.Controls.Add(Me.IdContatto)
        Me.Controls.Add(Me.DcStati)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DCPagamento2)
        Me.Controls.Add(Me.DCPagamento1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.lblLabels0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(74, 23)
        Me.MaximizeBox = False
        Me.Name = "FrmDatiAzienda"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DatiAzienda"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents IdentificativoCBI As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents EnteCBI As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
#End Region
End Class
