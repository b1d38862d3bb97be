Partial Friend Class TransferhqLocoIncassoDonorCorr
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents NumerotransazioneIncasso As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
    Public WithEvents V_sede As System.Windows.Forms.TextBox
    Public WithEvents v_progetto As System.Windows.Forms.TextBox
    Public WithEvents v_Valuta As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents Combo7 As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents Grossbirr As System.Windows.Forms.TextBox

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransferhqLocoIncassoDonorCorr))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.NumerotransazioneIncasso = New System.Windows.Forms.TextBox()
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.V_sede = New System.Windows.Forms.TextBox()
        Me.v_progetto = New System.Windows.Forms.TextBox()
        Me.v_Valuta = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Combo7 = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.Grossbirr = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame5.SuspendLayout
        Me.Frame2.SuspendLayout
        Me.Frame4.SuspendLayout
        Me.Frame1.SuspendLayout
        Me.SuspendLayout
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label6.Location = New System.Drawing.Point(8, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(161, 15)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Donor"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label6, "Debit = Dare")
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label13.Location = New System.Drawing.Point(8, 64)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(161, 15)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "To Account"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label13, "Debit = Dare")
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
        Me.ComboLingua.TabIndex = 38
        Me.ComboLingua.Text = "IT"
        '
        'NumerotransazioneIncasso
        '
        Me.NumerotransazioneIncasso.AcceptsReturn = true
        Me.NumerotransazioneIncasso.BackColor = System.Drawing.Color.FromARGB(255,255,192)
        Me.NumerotransazioneIncasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumerotransazioneIncasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumerotransazioneIncasso.Location = New System.Drawing.Point(121, 346)
        Me.NumerotransazioneIncasso.MaxLength = 0
        Me.NumerotransazioneIncasso.Name = "NumerotransazioneIncasso"
        Me.NumerotransazioneIncasso.ReadOnly = true
        Me.NumerotransazioneIncasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumerotransazioneIncasso.Size = New System.Drawing.Size(65, 20)
        Me.NumerotransazioneIncasso.TabIndex = 30
        Me.NumerotransazioneIncasso.TabStop = false
        '
        'Numerotransazione
        '
        Me.Numerotransazione.AcceptsReturn = true
        Me.Numerotransazione.BackColor = System.Drawing.Color.FromARGB(255,255,192)
        Me.Numerotransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerotransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerotransazione.Location = New System.Drawing.Point(121, 372)
        Me.Numerotransazione.MaxLength = 0
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.ReadOnly = true
        Me.Numerotransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerotransazione.Size = New System.Drawing.Size(65, 20)
        Me.Numerotransazione.TabIndex = 28
        Me.Numerotransazione.TabStop = false
        '
        'V_sede
        '
        Me.V_sede.AcceptsReturn = true
        Me.V_sede.BackColor = System.Drawing.Color.Red
        Me.V_sede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.V_sede.Enabled = false
        Me.V_sede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.V_sede.Location = New System.Drawing.Point(0, 0)
        Me.V_sede.MaxLength = 0
        Me.V_sede.Name = "V_sede"
        Me.V_sede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.V_sede.Size = New System.Drawing.Size(73, 20)
        Me.V_sede.TabIndex = 26
        Me.V_sede.TabStop = false
        Me.V_sede.Visible = false
        '
        'v_progetto
        '
        Me.v_progetto.AcceptsReturn = true
        Me.v_progetto.BackColor = System.Drawing.Color.Red
        Me.v_progetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.v_progetto.Enabled = false
        Me.v_progetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.v_progetto.Location = New System.Drawing.Point(0, 0)
        Me.v_progetto.MaxLength = 0
        Me.v_progetto.Name = "v_progetto"
        Me.v_progetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.v_progetto.Size = New System.Drawing.Size(73, 20)
        Me.v_progetto.TabIndex = 15
        Me.v_progetto.TabStop = false
        Me.v_progetto.Visible = false
        '
        'v_Valuta
        '
        Me.v_Valuta.AcceptsReturn = true
        Me.v_Valuta.BackColor = System.Drawing.Color.Red
        Me.v_Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.v_Valuta.Enabled = false
        Me.v_Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.v_Valuta.Location = New System.Drawing.Point(0, 0)
        Me.v_Valuta.MaxLength = 0
        Me.v_Valuta.Name = "v_Valuta"
        Me.v_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.v_Valuta.Size = New System.Drawing.Size(73, 20)
        Me.v_Valuta.TabIndex = 13
        Me.v_Valuta.TabStop = false
        Me.v_Valuta.Visible = false
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Enabled = false
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"),System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(263, 337)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(153, 57)
        Me.Command1.TabIndex = 11
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = false
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.Description)
        Me.Frame5.Controls.Add(Me.Combo7)
        Me.Frame5.Controls.Add(Me.DataCombo2)
        Me.Frame5.Controls.Add(Me.DCBanca1)
        Me.Frame5.Controls.Add(Me.Label9)
        Me.Frame5.Controls.Add(Me.Label6)
        Me.Frame5.Controls.Add(Me.Label3)
        Me.Frame5.Controls.Add(Me.Label13)
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(7, 200)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(573, 126)
        Me.Frame5.TabIndex = 24
        Me.Frame5.TabStop = false
        '
        'Description
        '
        Me.Description.AcceptsReturn = true
        Me.Description.BackColor = System.Drawing.SystemColors.Window
        Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Description.Location = New System.Drawing.Point(175, 39)
        Me.Description.MaxLength = 60
        Me.Description.Name = "Description"
        Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Description.Size = New System.Drawing.Size(388, 20)
        Me.Description.TabIndex = 8
        Me.Description.Text = "Cash from Donor"
        '
        'Combo7
        '
        Me.Combo7.AcceptsReturn = true
        Me.Combo7.BackColor = System.Drawing.Color.FromARGB(255,255,192)
        Me.Combo7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Combo7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo7.Location = New System.Drawing.Point(175, 17)
        Me.Combo7.MaxLength = 0
        Me.Combo7.Name = "Combo7"
        Me.Combo7.ReadOnly = true
        Me.Combo7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo7.Size = New System.Drawing.Size(388, 20)
        Me.Combo7.TabIndex = 7
        Me.Combo7.TabStop = false
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = true
        Me.DataCombo2.Location = New System.Drawing.Point(175, 85)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(388, 21)
        Me.DataCombo2.TabIndex = 10
        Me.DataCombo2.Visible = false
        '
        'DCBanca1
        '
        Me.DCBanca1.FormattingEnabled = true
        Me.DCBanca1.Location = New System.Drawing.Point(175, 61)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.Size = New System.Drawing.Size(388, 21)
        Me.DCBanca1.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label9.Location = New System.Drawing.Point(8, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(161, 15)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Description"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label3.Location = New System.Drawing.Point(8, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(161, 15)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Account Payable v/Donor"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = true
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(222, 357)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(17, 17)
        Me.Check2.TabIndex = 37
        Me.Check2.UseVisualStyleBackColor = false
        Me.Check2.Visible = false
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Iddate)
        Me.Frame2.Controls.Add(Me.ComboSedeAmm)
        Me.Frame2.Controls.Add(Me.ComboSede)
        Me.Frame2.Controls.Add(Me.DcProgetto)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(7, 32)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(573, 106)
        Me.Frame2.TabIndex = 18
        Me.Frame2.TabStop = false
        '
        'Iddate
        '
        Me.Iddate.AcceptsReturn = true
        Me.Iddate.BackColor = System.Drawing.SystemColors.Window
        Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Iddate.Location = New System.Drawing.Point(72, 16)
        Me.Iddate.MaxLength = 0
        Me.Iddate.Name = "Iddate"
        Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Iddate.Size = New System.Drawing.Size(81, 20)
        Me.Iddate.TabIndex = 0
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = true
        Me.ComboSedeAmm.Location = New System.Drawing.Point(390, 64)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(163, 21)
        Me.ComboSedeAmm.TabIndex = 3
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = true
        Me.ComboSede.Location = New System.Drawing.Point(72, 64)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(163, 21)
        Me.ComboSede.TabIndex = 2
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = true
        Me.DcProgetto.Location = New System.Drawing.Point(72, 39)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(481, 21)
        Me.DcProgetto.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label5.Location = New System.Drawing.Point(241, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(124, 15)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Field charged"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label22.Location = New System.Drawing.Point(8, 67)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(58, 15)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label2.Location = New System.Drawing.Point(8, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(58, 15)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Project"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label1.Location = New System.Drawing.Point(8, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 15)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.ExchangeRate)
        Me.Frame4.Controls.Add(Me.Grossbirr)
        Me.Frame4.Controls.Add(Me.Frame1)
        Me.Frame4.Controls.Add(Me.DataCombo3)
        Me.Frame4.Controls.Add(Me.Label19)
        Me.Frame4.Controls.Add(Me.Label8)
        Me.Frame4.Controls.Add(Me.Label18)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(7, 136)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(573, 65)
        Me.Frame4.TabIndex = 16
        Me.Frame4.TabStop = false
        '
        'ExchangeRate
        '
        Me.ExchangeRate.AcceptsReturn = true
        Me.ExchangeRate.BackColor = System.Drawing.Color.FromARGB(255,255,192)
        Me.ExchangeRate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExchangeRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExchangeRate.Location = New System.Drawing.Point(271, 35)
        Me.ExchangeRate.MaxLength = 0
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.ReadOnly = true
        Me.ExchangeRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExchangeRate.Size = New System.Drawing.Size(128, 20)
        Me.ExchangeRate.TabIndex = 35
        Me.ExchangeRate.TabStop = false
        Me.ExchangeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Grossbirr
        '
        Me.Grossbirr.AcceptsReturn = true
        Me.Grossbirr.BackColor = System.Drawing.SystemColors.Window
        Me.Grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Grossbirr.Location = New System.Drawing.Point(271, 16)
        Me.Grossbirr.MaxLength = 0
        Me.Grossbirr.Name = "Grossbirr"
        Me.Grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Grossbirr.Size = New System.Drawing.Size(128, 20)
        Me.Grossbirr.TabIndex = 5
        Me.Grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.NetTransferred)
        Me.Frame1.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Frame1.Location = New System.Drawing.Point(405, 8)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(165, 49)
        Me.Frame1.TabIndex = 17
        Me.Frame1.TabStop = false
        Me.Frame1.Text = "Contra Value in Euro"
        '
        'NetTransferred
        '
        Me.NetTransferred.AcceptsReturn = true
        Me.NetTransferred.BackColor = System.Drawing.SystemColors.Window
        Me.NetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NetTransferred.Location = New System.Drawing.Point(12, 16)
        Me.NetTransferred.MaxLength = 0
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NetTransferred.Size = New System.Drawing.Size(140, 20)
        Me.NetTransferred.TabIndex = 6
        Me.NetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = true
        Me.DataCombo3.Location = New System.Drawing.Point(90, 16)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(89, 21)
        Me.DataCombo3.TabIndex = 4
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label19.Location = New System.Drawing.Point(191, 37)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(74, 15)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "Rate"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label8.Location = New System.Drawing.Point(191, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(74, 15)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Net Cashed"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label18.Location = New System.Drawing.Point(8, 19)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(76, 15)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "Currency"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"),System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(429, 337)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(153, 57)
        Me.Command4.TabIndex = 14
        Me.Command4.TabStop = false
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = false
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label4.Location = New System.Drawing.Point(9, 349)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(113, 15)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Record no."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromARGB(0,0,128)
        Me.Label11.Location = New System.Drawing.Point(9, 375)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(113, 15)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Record no."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromARGB(128,128,255)
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-195, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(977, 28)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = "Cash from Donor"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TransferhqLocoIncassoDonorCorr
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(587, 406)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.NumerotransazioneIncasso)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Controls.Add(Me.V_sede)
        Me.Controls.Add(Me.v_progetto)
        Me.Controls.Add(Me.v_Valuta)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(105, 84)
        Me.MaximizeBox = false
        Me.Name = "TransferhqLocoIncassoDonorCorr"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame5.ResumeLayout(false)
        Me.Frame5.PerformLayout
        Me.Frame2.ResumeLayout(false)
        Me.Frame2.PerformLayout
        Me.Frame4.ResumeLayout(false)
        Me.Frame4.PerformLayout
        Me.Frame1.ResumeLayout(false)
        Me.Frame1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
#End Region 
End Class
