<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmDatiAzienda
#Region "Codice generato da Progettazione Windows Form "
    Inherits System.Windows.Forms.Form

    'Il form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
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
    Public WithEvents Nomesocietà As System.Windows.Forms.TextBox
    Public WithEvents Indirizzo As System.Windows.Forms.TextBox
    Public WithEvents Cap As System.Windows.Forms.TextBox
    Public WithEvents statooprovincia As System.Windows.Forms.TextBox
    Public WithEvents Codice_fiscale As System.Windows.Forms.TextBox
    Public WithEvents IdContatto As System.Windows.Forms.TextBox
    Public WithEvents BIC As System.Windows.Forms.TextBox
    Public WithEvents IBAN As System.Windows.Forms.TextBox
    Public WithEvents Abi As System.Windows.Forms.TextBox
    Public WithEvents Cab As System.Windows.Forms.TextBox
    Public WithEvents Cin As System.Windows.Forms.TextBox
    Public WithEvents C_Corrente As System.Windows.Forms.TextBox
    Public WithEvents Intestatario As System.Windows.Forms.TextBox
    Public WithEvents Banca As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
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
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents lblLabels0 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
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
        Me.Nomesocietà = New System.Windows.Forms.TextBox()
        Me.Indirizzo = New System.Windows.Forms.TextBox()
        Me.Cap = New System.Windows.Forms.TextBox()
        Me.statooprovincia = New System.Windows.Forms.TextBox()
        Me.Codice_fiscale = New System.Windows.Forms.TextBox()
        Me.IdContatto = New System.Windows.Forms.TextBox()
        Me.BIC = New System.Windows.Forms.TextBox()
        Me.IBAN = New System.Windows.Forms.TextBox()
        Me.Abi = New System.Windows.Forms.TextBox()
        Me.Cab = New System.Windows.Forms.TextBox()
        Me.Cin = New System.Windows.Forms.TextBox()
        Me.C_Corrente = New System.Windows.Forms.TextBox()
        Me.Intestatario = New System.Windows.Forms.TextBox()
        Me.Banca = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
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
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblLabels0 = New System.Windows.Forms.Label()
        Me.OrganoGoverno = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.RappresentanteLegale = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CFRappresentanteLegale = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CapitaleSociale = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SocioUnico = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.SezioneRU = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.NumeroREA = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.IdPaese = New System.Windows.Forms.TextBox()
        Me.CodiceINAIL = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Codice_FattEl = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.CodiceINPS = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.StatoLiquidazione = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.RegimeFisco = New System.Windows.Forms.TextBox()
        Me.DcFisco = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.AttivitaIG = New System.Windows.Forms.TextBox()
        Me.Attivita = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Sedi = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.PEC = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Web
        '
        Me.Web.AcceptsReturn = True
        Me.Web.BackColor = System.Drawing.SystemColors.Window
        Me.Web.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Web.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Web.Location = New System.Drawing.Point(105, 540)
        Me.Web.MaxLength = 0
        Me.Web.Name = "Web"
        Me.Web.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Web.Size = New System.Drawing.Size(307, 20)
        Me.Web.TabIndex = 34
        '
        'Numerofax
        '
        Me.Numerofax.AcceptsReturn = True
        Me.Numerofax.BackColor = System.Drawing.SystemColors.Window
        Me.Numerofax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerofax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerofax.Location = New System.Drawing.Point(496, 500)
        Me.Numerofax.MaxLength = 0
        Me.Numerofax.Name = "Numerofax"
        Me.Numerofax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerofax.Size = New System.Drawing.Size(307, 20)
        Me.Numerofax.TabIndex = 31
        '
        'Indirizzopostaelettronica
        '
        Me.Indirizzopostaelettronica.AcceptsReturn = True
        Me.Indirizzopostaelettronica.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzopostaelettronica.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzopostaelettronica.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzopostaelettronica.Location = New System.Drawing.Point(105, 520)
        Me.Indirizzopostaelettronica.MaxLength = 0
        Me.Indirizzopostaelettronica.Name = "Indirizzopostaelettronica"
        Me.Indirizzopostaelettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzopostaelettronica.Size = New System.Drawing.Size(307, 20)
        Me.Indirizzopostaelettronica.TabIndex = 32
        '
        'telefonoufficio
        '
        Me.telefonoufficio.AcceptsReturn = True
        Me.telefonoufficio.BackColor = System.Drawing.SystemColors.Window
        Me.telefonoufficio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.telefonoufficio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.telefonoufficio.Location = New System.Drawing.Point(105, 500)
        Me.telefonoufficio.MaxLength = 0
        Me.telefonoufficio.Name = "telefonoufficio"
        Me.telefonoufficio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.telefonoufficio.Size = New System.Drawing.Size(307, 20)
        Me.telefonoufficio.TabIndex = 30
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(699, 579)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(104, 51)
        Me.Command4.TabIndex = 39
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Image = CType(resources.GetObject("CmdCancel.Image"), System.Drawing.Image)
        Me.CmdCancel.Location = New System.Drawing.Point(595, 579)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(104, 51)
        Me.CmdCancel.TabIndex = 38
        Me.CmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'ComboFattura
        '
        Me.ComboFattura.BackColor = System.Drawing.SystemColors.Window
        Me.ComboFattura.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboFattura.Location = New System.Drawing.Point(105, 567)
        Me.ComboFattura.Name = "ComboFattura"
        Me.ComboFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboFattura.Size = New System.Drawing.Size(313, 21)
        Me.ComboFattura.TabIndex = 35
        Me.ComboFattura.TabStop = False
        Me.ComboFattura.Visible = False
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(698, 544)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(17, 17)
        Me.Check1.TabIndex = 46
        Me.Check1.UseVisualStyleBackColor = False
        Me.Check1.Visible = False
        '
        'p_iva
        '
        Me.p_iva.AcceptsReturn = True
        Me.p_iva.BackColor = System.Drawing.SystemColors.Window
        Me.p_iva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.p_iva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.p_iva.Location = New System.Drawing.Point(436, 100)
        Me.p_iva.MaxLength = 0
        Me.p_iva.Name = "p_iva"
        Me.p_iva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.p_iva.Size = New System.Drawing.Size(225, 20)
        Me.p_iva.TabIndex = 8
        '
        'Nomesocietà
        '
        Me.Nomesocietà.AcceptsReturn = True
        Me.Nomesocietà.BackColor = System.Drawing.SystemColors.Window
        Me.Nomesocietà.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nomesocietà.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nomesocietà.Location = New System.Drawing.Point(105, 33)
        Me.Nomesocietà.MaxLength = 255
        Me.Nomesocietà.Name = "Nomesocietà"
        Me.Nomesocietà.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nomesocietà.Size = New System.Drawing.Size(624, 20)
        Me.Nomesocietà.TabIndex = 0
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(105, 53)
        Me.Indirizzo.MaxLength = 255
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
        Me.Cap.Location = New System.Drawing.Point(105, 73)
        Me.Cap.MaxLength = 5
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
        Me.statooprovincia.Location = New System.Drawing.Point(535, 73)
        Me.statooprovincia.MaxLength = 2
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
        Me.Codice_fiscale.Location = New System.Drawing.Point(105, 100)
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
        Me.IdContatto.Location = New System.Drawing.Point(721, 553)
        Me.IdContatto.MaxLength = 0
        Me.IdContatto.Name = "IdContatto"
        Me.IdContatto.ReadOnly = True
        Me.IdContatto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdContatto.Size = New System.Drawing.Size(73, 20)
        Me.IdContatto.TabIndex = 26
        Me.IdContatto.TabStop = False
        Me.IdContatto.Visible = False
        '
        'BIC
        '
        Me.BIC.AcceptsReturn = True
        Me.BIC.BackColor = System.Drawing.SystemColors.Window
        Me.BIC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BIC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BIC.Location = New System.Drawing.Point(363, 474)
        Me.BIC.MaxLength = 12
        Me.BIC.Name = "BIC"
        Me.BIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BIC.Size = New System.Drawing.Size(137, 20)
        Me.BIC.TabIndex = 19
        '
        'IBAN
        '
        Me.IBAN.AcceptsReturn = True
        Me.IBAN.BackColor = System.Drawing.SystemColors.Window
        Me.IBAN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IBAN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IBAN.Location = New System.Drawing.Point(105, 474)
        Me.IBAN.MaxLength = 50
        Me.IBAN.Name = "IBAN"
        Me.IBAN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IBAN.Size = New System.Drawing.Size(225, 20)
        Me.IBAN.TabIndex = 28
        '
        'Abi
        '
        Me.Abi.AcceptsReturn = True
        Me.Abi.BackColor = System.Drawing.SystemColors.Window
        Me.Abi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Abi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Abi.Location = New System.Drawing.Point(105, 434)
        Me.Abi.MaxLength = 5
        Me.Abi.Name = "Abi"
        Me.Abi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Abi.Size = New System.Drawing.Size(57, 20)
        Me.Abi.TabIndex = 23
        '
        'Cab
        '
        Me.Cab.AcceptsReturn = True
        Me.Cab.BackColor = System.Drawing.SystemColors.Window
        Me.Cab.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cab.Location = New System.Drawing.Point(209, 434)
        Me.Cab.MaxLength = 5
        Me.Cab.Name = "Cab"
        Me.Cab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cab.Size = New System.Drawing.Size(57, 20)
        Me.Cab.TabIndex = 24
        '
        'Cin
        '
        Me.Cin.AcceptsReturn = True
        Me.Cin.BackColor = System.Drawing.SystemColors.Window
        Me.Cin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cin.Location = New System.Drawing.Point(313, 434)
        Me.Cin.MaxLength = 1
        Me.Cin.Name = "Cin"
        Me.Cin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cin.Size = New System.Drawing.Size(25, 20)
        Me.Cin.TabIndex = 25
        '
        'C_Corrente
        '
        Me.C_Corrente.AcceptsReturn = True
        Me.C_Corrente.BackColor = System.Drawing.SystemColors.Window
        Me.C_Corrente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.C_Corrente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.C_Corrente.Location = New System.Drawing.Point(433, 434)
        Me.C_Corrente.MaxLength = 20
        Me.C_Corrente.Name = "C_Corrente"
        Me.C_Corrente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.C_Corrente.Size = New System.Drawing.Size(177, 20)
        Me.C_Corrente.TabIndex = 26
        '
        'Intestatario
        '
        Me.Intestatario.AcceptsReturn = True
        Me.Intestatario.BackColor = System.Drawing.SystemColors.Window
        Me.Intestatario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Intestatario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Intestatario.Location = New System.Drawing.Point(582, 474)
        Me.Intestatario.MaxLength = 50
        Me.Intestatario.Name = "Intestatario"
        Me.Intestatario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Intestatario.Size = New System.Drawing.Size(221, 20)
        Me.Intestatario.TabIndex = 29
        '
        'Banca
        '
        Me.Banca.AcceptsReturn = True
        Me.Banca.BackColor = System.Drawing.SystemColors.Window
        Me.Banca.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Banca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Banca.Location = New System.Drawing.Point(105, 454)
        Me.Banca.MaxLength = 100
        Me.Banca.Name = "Banca"
        Me.Banca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Banca.Size = New System.Drawing.Size(505, 20)
        Me.Banca.TabIndex = 27
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(620, 73)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(161, 21)
        Me.DataCombo2.TabIndex = 5
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(249, 73)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(241, 21)
        Me.DataCombo1.TabIndex = 3
        '
        'DCPagamento2
        '
        Me.DCPagamento2.FormattingEnabled = True
        Me.DCPagamento2.Location = New System.Drawing.Point(105, 609)
        Me.DCPagamento2.Name = "DCPagamento2"
        Me.DCPagamento2.Size = New System.Drawing.Size(456, 21)
        Me.DCPagamento2.TabIndex = 37
        '
        'DCPagamento1
        '
        Me.DCPagamento1.FormattingEnabled = True
        Me.DCPagamento1.Location = New System.Drawing.Point(105, 588)
        Me.DCPagamento1.Name = "DCPagamento1"
        Me.DCPagamento1.Size = New System.Drawing.Size(456, 21)
        Me.DCPagamento1.TabIndex = 36
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(5, 545)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(89, 15)
        Me.Label13.TabIndex = 51
        Me.Label13.Text = "Web"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(5, 503)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(66, 15)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "Telefono"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(413, 503)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(89, 15)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Numero fax"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(5, 523)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(66, 15)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Ind. E_Mail"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(5, 591)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(100, 15)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "Modalità Incasso"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(343, 103)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(66, 15)
        Me.Label24.TabIndex = 45
        Me.Label24.Text = "Partita IVA"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(5, 612)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(100, 15)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Modalità Pag.to"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(5, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(66, 15)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Nome società"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(5, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(66, 15)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Indirizzo"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(5, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(66, 15)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "C.A.P."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(184, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(59, 15)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Città"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(496, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(33, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Prov"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(573, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(41, 15)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Stato"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(5, 570)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(66, 15)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Tipo Fattura"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Visible = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(5, 103)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(78, 15)
        Me.Label23.TabIndex = 36
        Me.Label23.Text = "Codice fiscale"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(5, 481)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(66, 15)
        Me.Label26.TabIndex = 35
        Me.Label26.Text = "IBAN"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(5, 441)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(66, 15)
        Me.Label27.TabIndex = 34
        Me.Label27.Text = "ABI"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(169, 437)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(33, 15)
        Me.Label28.TabIndex = 33
        Me.Label28.Text = "CAB"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(273, 437)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(33, 15)
        Me.Label29.TabIndex = 32
        Me.Label29.Text = "CIN"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(345, 437)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(81, 15)
        Me.Label30.TabIndex = 31
        Me.Label30.Text = "C/Corrente"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(330, 477)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(33, 15)
        Me.Label31.TabIndex = 30
        Me.Label31.Text = "BIC"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(500, 477)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(82, 15)
        Me.Label32.TabIndex = 29
        Me.Label32.Text = "Intestatario C/C"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(5, 461)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(66, 15)
        Me.Label33.TabIndex = 28
        Me.Label33.Text = "Banca"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-4, 1)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(827, 29)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "Dati Generali Azienda"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels0
        '
        Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels0.Location = New System.Drawing.Point(433, 545)
        Me.lblLabels0.Name = "lblLabels0"
        Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels0.Size = New System.Drawing.Size(217, 15)
        Me.lblLabels0.TabIndex = 23
        Me.lblLabels0.Text = "VELLALOR"
        Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLabels0.Visible = False
        '
        'OrganoGoverno
        '
        Me.OrganoGoverno.AcceptsReturn = True
        Me.OrganoGoverno.BackColor = System.Drawing.SystemColors.Window
        Me.OrganoGoverno.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OrganoGoverno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OrganoGoverno.Location = New System.Drawing.Point(105, 124)
        Me.OrganoGoverno.MaxLength = 16
        Me.OrganoGoverno.Name = "OrganoGoverno"
        Me.OrganoGoverno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OrganoGoverno.Size = New System.Drawing.Size(225, 20)
        Me.OrganoGoverno.TabIndex = 9
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(5, 127)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(89, 15)
        Me.Label14.TabIndex = 55
        Me.Label14.Text = "Organo di Gov."
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RappresentanteLegale
        '
        Me.RappresentanteLegale.AcceptsReturn = True
        Me.RappresentanteLegale.BackColor = System.Drawing.SystemColors.Window
        Me.RappresentanteLegale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RappresentanteLegale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RappresentanteLegale.Location = New System.Drawing.Point(105, 144)
        Me.RappresentanteLegale.MaxLength = 100
        Me.RappresentanteLegale.Name = "RappresentanteLegale"
        Me.RappresentanteLegale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RappresentanteLegale.Size = New System.Drawing.Size(371, 20)
        Me.RappresentanteLegale.TabIndex = 10
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(5, 147)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(89, 15)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "Rappr. Legale"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CFRappresentanteLegale
        '
        Me.CFRappresentanteLegale.AcceptsReturn = True
        Me.CFRappresentanteLegale.BackColor = System.Drawing.SystemColors.Window
        Me.CFRappresentanteLegale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CFRappresentanteLegale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CFRappresentanteLegale.Location = New System.Drawing.Point(582, 144)
        Me.CFRappresentanteLegale.MaxLength = 16
        Me.CFRappresentanteLegale.Name = "CFRappresentanteLegale"
        Me.CFRappresentanteLegale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CFRappresentanteLegale.Size = New System.Drawing.Size(225, 20)
        Me.CFRappresentanteLegale.TabIndex = 11
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(490, 147)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(78, 15)
        Me.Label16.TabIndex = 59
        Me.Label16.Text = "Codice fiscale"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CapitaleSociale
        '
        Me.CapitaleSociale.AcceptsReturn = True
        Me.CapitaleSociale.BackColor = System.Drawing.SystemColors.Window
        Me.CapitaleSociale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CapitaleSociale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CapitaleSociale.Location = New System.Drawing.Point(105, 164)
        Me.CapitaleSociale.MaxLength = 16
        Me.CapitaleSociale.Name = "CapitaleSociale"
        Me.CapitaleSociale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CapitaleSociale.Size = New System.Drawing.Size(125, 20)
        Me.CapitaleSociale.TabIndex = 12
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(5, 167)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(89, 15)
        Me.Label17.TabIndex = 61
        Me.Label17.Text = "Fondo Dotazione"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SocioUnico
        '
        Me.SocioUnico.BackColor = System.Drawing.SystemColors.Control
        Me.SocioUnico.Cursor = System.Windows.Forms.Cursors.Default
        Me.SocioUnico.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SocioUnico.Location = New System.Drawing.Point(351, 167)
        Me.SocioUnico.Name = "SocioUnico"
        Me.SocioUnico.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SocioUnico.Size = New System.Drawing.Size(15, 15)
        Me.SocioUnico.TabIndex = 63
        Me.SocioUnico.UseVisualStyleBackColor = False
        Me.SocioUnico.Visible = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(230, 167)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(121, 15)
        Me.Label18.TabIndex = 62
        Me.Label18.Text = "Socio Unico"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label18.Visible = False
        '
        'SezioneRU
        '
        Me.SezioneRU.AcceptsReturn = True
        Me.SezioneRU.BackColor = System.Drawing.SystemColors.Window
        Me.SezioneRU.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SezioneRU.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SezioneRU.Location = New System.Drawing.Point(105, 184)
        Me.SezioneRU.MaxLength = 0
        Me.SezioneRU.Name = "SezioneRU"
        Me.SezioneRU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SezioneRU.Size = New System.Drawing.Size(385, 20)
        Me.SezioneRU.TabIndex = 14
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(5, 187)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(89, 15)
        Me.Label19.TabIndex = 65
        Me.Label19.Text = "Registro Unico"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumeroREA
        '
        Me.NumeroREA.AcceptsReturn = True
        Me.NumeroREA.BackColor = System.Drawing.SystemColors.Window
        Me.NumeroREA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroREA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroREA.Location = New System.Drawing.Point(582, 184)
        Me.NumeroREA.MaxLength = 20
        Me.NumeroREA.Name = "NumeroREA"
        Me.NumeroREA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroREA.Size = New System.Drawing.Size(225, 20)
        Me.NumeroREA.TabIndex = 15
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(496, 187)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(89, 15)
        Me.Label20.TabIndex = 67
        Me.Label20.Text = "Iscrizione REA"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IdPaese
        '
        Me.IdPaese.AcceptsReturn = True
        Me.IdPaese.BackColor = System.Drawing.Color.White
        Me.IdPaese.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IdPaese.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IdPaese.Location = New System.Drawing.Point(781, 73)
        Me.IdPaese.MaxLength = 2
        Me.IdPaese.Name = "IdPaese"
        Me.IdPaese.ReadOnly = True
        Me.IdPaese.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdPaese.Size = New System.Drawing.Size(33, 20)
        Me.IdPaese.TabIndex = 6
        Me.IdPaese.TabStop = False
        '
        'CodiceINAIL
        '
        Me.CodiceINAIL.AcceptsReturn = True
        Me.CodiceINAIL.BackColor = System.Drawing.SystemColors.Window
        Me.CodiceINAIL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CodiceINAIL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CodiceINAIL.Location = New System.Drawing.Point(582, 204)
        Me.CodiceINAIL.MaxLength = 20
        Me.CodiceINAIL.Name = "CodiceINAIL"
        Me.CodiceINAIL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CodiceINAIL.Size = New System.Drawing.Size(225, 20)
        Me.CodiceINAIL.TabIndex = 18
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(496, 207)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(89, 15)
        Me.Label22.TabIndex = 72
        Me.Label22.Text = "Codice INAIL"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Codice_FattEl
        '
        Me.Codice_FattEl.AcceptsReturn = True
        Me.Codice_FattEl.BackColor = System.Drawing.SystemColors.Window
        Me.Codice_FattEl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Codice_FattEl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Codice_FattEl.Location = New System.Drawing.Point(105, 204)
        Me.Codice_FattEl.MaxLength = 7
        Me.Codice_FattEl.Name = "Codice_FattEl"
        Me.Codice_FattEl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Codice_FattEl.Size = New System.Drawing.Size(101, 20)
        Me.Codice_FattEl.TabIndex = 16
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(5, 207)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(89, 15)
        Me.Label25.TabIndex = 70
        Me.Label25.Text = "Codice Fatt El"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CodiceINPS
        '
        Me.CodiceINPS.AcceptsReturn = True
        Me.CodiceINPS.BackColor = System.Drawing.SystemColors.Window
        Me.CodiceINPS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CodiceINPS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CodiceINPS.Location = New System.Drawing.Point(317, 204)
        Me.CodiceINPS.MaxLength = 20
        Me.CodiceINPS.Name = "CodiceINPS"
        Me.CodiceINPS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CodiceINPS.Size = New System.Drawing.Size(173, 20)
        Me.CodiceINPS.TabIndex = 17
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(217, 207)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(89, 15)
        Me.Label34.TabIndex = 74
        Me.Label34.Text = "Codice INPS"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatoLiquidazione
        '
        Me.StatoLiquidazione.AcceptsReturn = True
        Me.StatoLiquidazione.BackColor = System.Drawing.SystemColors.Window
        Me.StatoLiquidazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StatoLiquidazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StatoLiquidazione.Location = New System.Drawing.Point(582, 164)
        Me.StatoLiquidazione.MaxLength = 2
        Me.StatoLiquidazione.Name = "StatoLiquidazione"
        Me.StatoLiquidazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatoLiquidazione.Size = New System.Drawing.Size(32, 20)
        Me.StatoLiquidazione.TabIndex = 13
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(372, 167)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(207, 15)
        Me.Label35.TabIndex = 76
        Me.Label35.Text = "Codice Stato Liquidazione (LN default)"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RegimeFisco
        '
        Me.RegimeFisco.AcceptsReturn = True
        Me.RegimeFisco.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.RegimeFisco.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RegimeFisco.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RegimeFisco.Location = New System.Drawing.Point(172, 224)
        Me.RegimeFisco.MaxLength = 100
        Me.RegimeFisco.Name = "RegimeFisco"
        Me.RegimeFisco.ReadOnly = True
        Me.RegimeFisco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RegimeFisco.Size = New System.Drawing.Size(635, 20)
        Me.RegimeFisco.TabIndex = 79
        Me.RegimeFisco.TabStop = False
        Me.RegimeFisco.Visible = False
        '
        'DcFisco
        '
        Me.DcFisco.FormattingEnabled = True
        Me.DcFisco.Location = New System.Drawing.Point(105, 224)
        Me.DcFisco.Name = "DcFisco"
        Me.DcFisco.Size = New System.Drawing.Size(689, 21)
        Me.DcFisco.TabIndex = 19
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(5, 227)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(89, 15)
        Me.Label36.TabIndex = 80
        Me.Label36.Text = "Regime Fiscale"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(5, 247)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(100, 15)
        Me.Label37.TabIndex = 82
        Me.Label37.Text = "Attività Int. Gen."
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AttivitaIG
        '
        Me.AttivitaIG.Location = New System.Drawing.Point(105, 247)
        Me.AttivitaIG.Multiline = True
        Me.AttivitaIG.Name = "AttivitaIG"
        Me.AttivitaIG.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.AttivitaIG.Size = New System.Drawing.Size(702, 61)
        Me.AttivitaIG.TabIndex = 20
        '
        'Attivita
        '
        Me.Attivita.Location = New System.Drawing.Point(105, 308)
        Me.Attivita.Multiline = True
        Me.Attivita.Name = "Attivita"
        Me.Attivita.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Attivita.Size = New System.Drawing.Size(702, 61)
        Me.Attivita.TabIndex = 21
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(5, 308)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(100, 15)
        Me.Label38.TabIndex = 135
        Me.Label38.Text = "Attività"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sedi
        '
        Me.Sedi.Location = New System.Drawing.Point(105, 367)
        Me.Sedi.Multiline = True
        Me.Sedi.Name = "Sedi"
        Me.Sedi.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Sedi.Size = New System.Drawing.Size(702, 61)
        Me.Sedi.TabIndex = 22
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(5, 367)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(100, 15)
        Me.Label39.TabIndex = 137
        Me.Label39.Text = "Sedi"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PEC
        '
        Me.PEC.AcceptsReturn = True
        Me.PEC.BackColor = System.Drawing.SystemColors.Window
        Me.PEC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PEC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PEC.Location = New System.Drawing.Point(496, 520)
        Me.PEC.MaxLength = 0
        Me.PEC.Name = "PEC"
        Me.PEC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PEC.Size = New System.Drawing.Size(307, 20)
        Me.PEC.TabIndex = 33
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(430, 523)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(66, 15)
        Me.Label40.TabIndex = 140
        Me.Label40.Text = "Ind. E_Mail"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmDatiAzienda
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(819, 637)
        Me.Controls.Add(Me.PEC)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Sedi)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Attivita)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.AttivitaIG)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.DcFisco)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.RegimeFisco)
        Me.Controls.Add(Me.StatoLiquidazione)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.CodiceINPS)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.CodiceINAIL)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Codice_FattEl)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.IdPaese)
        Me.Controls.Add(Me.NumeroREA)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.SezioneRU)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.SocioUnico)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.CapitaleSociale)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.CFRappresentanteLegale)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.RappresentanteLegale)
        Me.Controls.Add(Me.OrganoGoverno)
        Me.Controls.Add(Me.Web)
        Me.Controls.Add(Me.Numerofax)
        Me.Controls.Add(Me.Indirizzopostaelettronica)
        Me.Controls.Add(Me.telefonoufficio)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.ComboFattura)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.p_iva)
        Me.Controls.Add(Me.Nomesocietà)
        Me.Controls.Add(Me.Indirizzo)
        Me.Controls.Add(Me.Cap)
        Me.Controls.Add(Me.statooprovincia)
        Me.Controls.Add(Me.Codice_fiscale)
        Me.Controls.Add(Me.IdContatto)
        Me.Controls.Add(Me.BIC)
        Me.Controls.Add(Me.IBAN)
        Me.Controls.Add(Me.Abi)
        Me.Controls.Add(Me.Cab)
        Me.Controls.Add(Me.Cin)
        Me.Controls.Add(Me.C_Corrente)
        Me.Controls.Add(Me.Intestatario)
        Me.Controls.Add(Me.Banca)
        Me.Controls.Add(Me.DataCombo2)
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
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.lblLabels0)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label23)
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
    Public WithEvents OrganoGoverno As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents RappresentanteLegale As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents CFRappresentanteLegale As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents CapitaleSociale As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents SocioUnico As System.Windows.Forms.CheckBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents SezioneRU As System.Windows.Forms.TextBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents NumeroREA As System.Windows.Forms.TextBox
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents IdPaese As System.Windows.Forms.TextBox
    Public WithEvents CodiceINAIL As System.Windows.Forms.TextBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Codice_FattEl As System.Windows.Forms.TextBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents CodiceINPS As System.Windows.Forms.TextBox
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents StatoLiquidazione As System.Windows.Forms.TextBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents RegimeFisco As System.Windows.Forms.TextBox
    Public WithEvents DcFisco As System.Windows.Forms.ComboBox
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents AttivitaIG As System.Windows.Forms.TextBox
    Friend WithEvents Attivita As System.Windows.Forms.TextBox
    Public WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Sedi As System.Windows.Forms.TextBox
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents PEC As System.Windows.Forms.TextBox
    Public WithEvents Label40 As System.Windows.Forms.Label
#End Region
End Class
