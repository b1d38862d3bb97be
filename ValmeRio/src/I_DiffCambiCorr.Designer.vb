<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class I_DiffCambiCorr
#Region "Codice generato da Progettazione Windows Form "
	Inherits System.Windows.Forms.Form
	
	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    Public WithEvents Label21 As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_DiffCambiCorr))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.V_Euro = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Option15 = New System.Windows.Forms.RadioButton()
        Me.Option14 = New System.Windows.Forms.RadioButton()
        Me.Option13 = New System.Windows.Forms.RadioButton()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.V_Valuta = New System.Windows.Forms.TextBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DC_Valuta = New System.Windows.Forms.ComboBox()
        Me.DcCTransitorio = New System.Windows.Forms.ComboBox()
        Me.DCDebito = New System.Windows.Forms.ComboBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'V_Euro
        '
        Me.V_Euro.AcceptsReturn = True
        Me.V_Euro.BackColor = System.Drawing.Color.White
        Me.V_Euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.V_Euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.V_Euro.Location = New System.Drawing.Point(347, 253)
        Me.V_Euro.MaxLength = 0
        Me.V_Euro.Name = "V_Euro"
        Me.V_Euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.V_Euro.Size = New System.Drawing.Size(89, 20)
        Me.V_Euro.TabIndex = 45
        Me.V_Euro.TabStop = False
        Me.V_Euro.Text = "0,00"
        Me.V_Euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.V_Euro, "+ se Diff. Cambio attiva")
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-223, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(961, 25)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Exchange difference - Amend"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.SystemColors.Control
        Me.Check3.Checked = True
        Me.Check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.Enabled = False
        Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check3.Location = New System.Drawing.Point(197, 256)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(17, 17)
        Me.Check3.TabIndex = 67
        Me.Check3.UseVisualStyleBackColor = False
        '
        'Option15
        '
        Me.Option15.BackColor = System.Drawing.SystemColors.Control
        Me.Option15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option15.Location = New System.Drawing.Point(145, 118)
        Me.Option15.Name = "Option15"
        Me.Option15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option15.Size = New System.Drawing.Size(16, 18)
        Me.Option15.TabIndex = 63
        Me.Option15.TabStop = True
        Me.Option15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option15.UseVisualStyleBackColor = False
        '
        'Option14
        '
        Me.Option14.BackColor = System.Drawing.SystemColors.Control
        Me.Option14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option14.Location = New System.Drawing.Point(352, 118)
        Me.Option14.Name = "Option14"
        Me.Option14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option14.Size = New System.Drawing.Size(16, 18)
        Me.Option14.TabIndex = 62
        Me.Option14.TabStop = True
        Me.Option14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option14.UseVisualStyleBackColor = False
        '
        'Option13
        '
        Me.Option13.BackColor = System.Drawing.SystemColors.Control
        Me.Option13.Checked = True
        Me.Option13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option13.Location = New System.Drawing.Point(490, 118)
        Me.Option13.Name = "Option13"
        Me.Option13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option13.Size = New System.Drawing.Size(16, 18)
        Me.Option13.TabIndex = 61
        Me.Option13.TabStop = True
        Me.Option13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option13.UseVisualStyleBackColor = False
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(84, 188)
        Me.Descrizione.MaxLength = 60
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(425, 20)
        Me.Descrizione.TabIndex = 42
        Me.Descrizione.Text = "Exchange difference"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(362, 283)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(137, 57)
        Me.Command4.TabIndex = 59
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Enabled = False
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(218, 283)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(137, 57)
        Me.Command1.TabIndex = 47
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Numerotransazione_S
        '
        Me.Numerotransazione_S.AcceptsReturn = True
        Me.Numerotransazione_S.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Numerotransazione_S.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerotransazione_S.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerotransazione_S.Location = New System.Drawing.Point(132, 318)
        Me.Numerotransazione_S.MaxLength = 0
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.ReadOnly = True
        Me.Numerotransazione_S.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerotransazione_S.Size = New System.Drawing.Size(65, 20)
        Me.Numerotransazione_S.TabIndex = 57
        Me.Numerotransazione_S.TabStop = False
        '
        'V_Valuta
        '
        Me.V_Valuta.AcceptsReturn = True
        Me.V_Valuta.BackColor = System.Drawing.Color.White
        Me.V_Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.V_Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.V_Valuta.Location = New System.Drawing.Point(250, 253)
        Me.V_Valuta.MaxLength = 0
        Me.V_Valuta.Name = "V_Valuta"
        Me.V_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.V_Valuta.Size = New System.Drawing.Size(97, 20)
        Me.V_Valuta.TabIndex = 44
        Me.V_Valuta.TabStop = False
        Me.V_Valuta.Text = "0,00"
        Me.V_Valuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Iddate
        '
        Me.Iddate.AcceptsReturn = True
        Me.Iddate.BackColor = System.Drawing.SystemColors.Window
        Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Iddate.Location = New System.Drawing.Point(84, 35)
        Me.Iddate.MaxLength = 0
        Me.Iddate.Name = "Iddate"
        Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Iddate.Size = New System.Drawing.Size(73, 20)
        Me.Iddate.TabIndex = 38
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(84, 81)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(160, 21)
        Me.ComboSede.TabIndex = 39
        '
        'DC_Valuta
        '
        Me.DC_Valuta.FormattingEnabled = True
        Me.DC_Valuta.Location = New System.Drawing.Point(83, 253)
        Me.DC_Valuta.Name = "DC_Valuta"
        Me.DC_Valuta.Size = New System.Drawing.Size(72, 21)
        Me.DC_Valuta.TabIndex = 43
        '
        'DcCTransitorio
        '
        Me.DcCTransitorio.FormattingEnabled = True
        Me.DcCTransitorio.Location = New System.Drawing.Point(84, 210)
        Me.DcCTransitorio.Name = "DcCTransitorio"
        Me.DcCTransitorio.Size = New System.Drawing.Size(425, 21)
        Me.DcCTransitorio.TabIndex = 46
        '
        'DCDebito
        '
        Me.DCDebito.FormattingEnabled = True
        Me.DCDebito.Location = New System.Drawing.Point(84, 140)
        Me.DCDebito.Name = "DCDebito"
        Me.DCDebito.Size = New System.Drawing.Size(425, 21)
        Me.DCDebito.TabIndex = 40
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(84, 164)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(425, 21)
        Me.DataCombo2.TabIndex = 41
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(84, 57)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(425, 21)
        Me.DcProgetto.TabIndex = 70
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(349, 81)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(160, 21)
        Me.ComboSedeAmm.TabIndex = 71
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(5, 165)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(73, 17)
        Me.Label12.TabIndex = 69
        Me.Label12.Text = "Supplier"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(161, 238)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(97, 15)
        Me.Label27.TabIndex = 68
        Me.Label27.Text = "Fixed exchange"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(380, 118)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(98, 18)
        Me.Label28.TabIndex = 66
        Me.Label28.Text = "Clear filters"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(173, 118)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(167, 18)
        Me.Label24.TabIndex = 65
        Me.Label24.Text = "Only B.Items Project A---->Z"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(16, 118)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(117, 18)
        Me.Label25.TabIndex = 64
        Me.Label25.Text = "View: Digit B.Items"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(5, 214)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(73, 17)
        Me.Label30.TabIndex = 60
        Me.Label30.Text = "Contra Account"
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(76, 319)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(49, 17)
        Me.Label26.TabIndex = 58
        Me.Label26.Text = "Rkd Nr."
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(345, 236)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(89, 17)
        Me.Label8.TabIndex = 56
        Me.Label8.Text = "Euro"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(89, 238)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(66, 17)
        Me.Label4.TabIndex = 55
        Me.Label4.Text = "Currency"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(260, 236)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(87, 17)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Amount"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(5, 190)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(73, 17)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "Description"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(5, 144)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(73, 17)
        Me.Label14.TabIndex = 52
        Me.Label14.Text = "Debit"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(5, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(73, 17)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Date"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(5, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(73, 16)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Project"
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(5, 85)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(73, 17)
        Me.Label22.TabIndex = 49
        Me.Label22.Text = "Branch"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(283, 85)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(49, 17)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "Field"
        Me.Label10.Visible = False
        '
        'I_DiffCambiCorr
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(515, 348)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Option15)
        Me.Controls.Add(Me.Option14)
        Me.Controls.Add(Me.Option13)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Numerotransazione_S)
        Me.Controls.Add(Me.V_Valuta)
        Me.Controls.Add(Me.V_Euro)
        Me.Controls.Add(Me.Iddate)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DC_Valuta)
        Me.Controls.Add(Me.DcCTransitorio)
        Me.Controls.Add(Me.DCDebito)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(65, -8)
        Me.MaximizeBox = False
        Me.Name = "I_DiffCambiCorr"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Option15 As System.Windows.Forms.RadioButton
    Public WithEvents Option14 As System.Windows.Forms.RadioButton
    Public WithEvents Option13 As System.Windows.Forms.RadioButton
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents V_Valuta As System.Windows.Forms.TextBox
    Public WithEvents V_Euro As System.Windows.Forms.TextBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DC_Valuta As System.Windows.Forms.ComboBox
    Public WithEvents DcCTransitorio As System.Windows.Forms.ComboBox
    Public WithEvents DCDebito As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
#End Region 
End Class
