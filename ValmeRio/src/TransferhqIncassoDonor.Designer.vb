Partial Friend Class TransferhqIncassoDonor
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransferhqIncassoDonor))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.NumerotransazioneIncasso = New System.Windows.Forms.TextBox()
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.V_sede = New System.Windows.Forms.TextBox()
        Me.v_progetto = New System.Windows.Forms.TextBox()
        Me.v_Valuta = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.ContoAvereDonor = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DCBItem2 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.NetTransferred = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ExchangeRate = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.SuspendLayout()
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
        Me.NumerotransazioneIncasso.AcceptsReturn = True
        Me.NumerotransazioneIncasso.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumerotransazioneIncasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumerotransazioneIncasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumerotransazioneIncasso.Location = New System.Drawing.Point(122, 365)
        Me.NumerotransazioneIncasso.MaxLength = 0
        Me.NumerotransazioneIncasso.Name = "NumerotransazioneIncasso"
        Me.NumerotransazioneIncasso.ReadOnly = True
        Me.NumerotransazioneIncasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumerotransazioneIncasso.Size = New System.Drawing.Size(98, 20)
        Me.NumerotransazioneIncasso.TabIndex = 36
        Me.NumerotransazioneIncasso.TabStop = False
        Me.NumerotransazioneIncasso.Visible = False
        '
        'Numerotransazione
        '
        Me.Numerotransazione.AcceptsReturn = True
        Me.Numerotransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Numerotransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerotransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerotransazione.Location = New System.Drawing.Point(122, 389)
        Me.Numerotransazione.MaxLength = 0
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.ReadOnly = True
        Me.Numerotransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerotransazione.Size = New System.Drawing.Size(98, 20)
        Me.Numerotransazione.TabIndex = 30
        Me.Numerotransazione.TabStop = False
        Me.Numerotransazione.Visible = False
        '
        'V_sede
        '
        Me.V_sede.AcceptsReturn = True
        Me.V_sede.BackColor = System.Drawing.Color.Red
        Me.V_sede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.V_sede.Enabled = False
        Me.V_sede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.V_sede.Location = New System.Drawing.Point(0, 0)
        Me.V_sede.MaxLength = 0
        Me.V_sede.Name = "V_sede"
        Me.V_sede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.V_sede.Size = New System.Drawing.Size(73, 20)
        Me.V_sede.TabIndex = 26
        Me.V_sede.TabStop = False
        Me.V_sede.Visible = False
        '
        'v_progetto
        '
        Me.v_progetto.AcceptsReturn = True
        Me.v_progetto.BackColor = System.Drawing.Color.Red
        Me.v_progetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.v_progetto.Enabled = False
        Me.v_progetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.v_progetto.Location = New System.Drawing.Point(0, 0)
        Me.v_progetto.MaxLength = 0
        Me.v_progetto.Name = "v_progetto"
        Me.v_progetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.v_progetto.Size = New System.Drawing.Size(73, 20)
        Me.v_progetto.TabIndex = 14
        Me.v_progetto.TabStop = False
        Me.v_progetto.Visible = False
        '
        'v_Valuta
        '
        Me.v_Valuta.AcceptsReturn = True
        Me.v_Valuta.BackColor = System.Drawing.Color.Red
        Me.v_Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.v_Valuta.Enabled = False
        Me.v_Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.v_Valuta.Location = New System.Drawing.Point(0, 0)
        Me.v_Valuta.MaxLength = 0
        Me.v_Valuta.Name = "v_Valuta"
        Me.v_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.v_Valuta.Size = New System.Drawing.Size(73, 20)
        Me.v_Valuta.TabIndex = 12
        Me.v_Valuta.TabStop = False
        Me.v_Valuta.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Enabled = False
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(279, 353)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(129, 57)
        Me.Command1.TabIndex = 10
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Description
        '
        Me.Description.AcceptsReturn = True
        Me.Description.BackColor = System.Drawing.SystemColors.Window
        Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Description.Location = New System.Drawing.Point(139, 260)
        Me.Description.MaxLength = 60
        Me.Description.Name = "Description"
        Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Description.Size = New System.Drawing.Size(405, 20)
        Me.Description.TabIndex = 7
        Me.Description.Text = "Cash from Donor"
        '
        'ContoAvereDonor
        '
        Me.ContoAvereDonor.AcceptsReturn = True
        Me.ContoAvereDonor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ContoAvereDonor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContoAvereDonor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContoAvereDonor.Location = New System.Drawing.Point(139, 238)
        Me.ContoAvereDonor.MaxLength = 0
        Me.ContoAvereDonor.Name = "ContoAvereDonor"
        Me.ContoAvereDonor.ReadOnly = True
        Me.ContoAvereDonor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContoAvereDonor.Size = New System.Drawing.Size(405, 20)
        Me.ContoAvereDonor.TabIndex = 34
        Me.ContoAvereDonor.TabStop = False
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(139, 306)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(405, 21)
        Me.DataCombo2.TabIndex = 9
        Me.DataCombo2.Visible = False
        '
        'DCBItem2
        '
        Me.DCBItem2.FormattingEnabled = True
        Me.DCBItem2.Location = New System.Drawing.Point(139, 282)
        Me.DCBItem2.Name = "DCBItem2"
        Me.DCBItem2.Size = New System.Drawing.Size(405, 21)
        Me.DCBItem2.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(2, 263)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(131, 15)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Description"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(2, 309)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(131, 15)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Donor"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(2, 241)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(131, 15)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Installment received"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(2, 285)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(131, 15)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Account to be credited"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Iddate)
        Me.Frame2.Controls.Add(Me.ComboSedeAmm)
        Me.Frame2.Controls.Add(Me.ComboSede)
        Me.Frame2.Controls.Add(Me.DcProgetto)
        Me.Frame2.Controls.Add(Me.Label24)
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(2, 32)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(542, 95)
        Me.Frame2.TabIndex = 17
        Me.Frame2.TabStop = False
        '
        'Iddate
        '
        Me.Iddate.AcceptsReturn = True
        Me.Iddate.BackColor = System.Drawing.SystemColors.Window
        Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Iddate.Location = New System.Drawing.Point(137, 9)
        Me.Iddate.MaxLength = 0
        Me.Iddate.Name = "Iddate"
        Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Iddate.Size = New System.Drawing.Size(81, 20)
        Me.Iddate.TabIndex = 0
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(406, 55)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(132, 21)
        Me.ComboSedeAmm.TabIndex = 3
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(137, 55)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(129, 21)
        Me.ComboSede.TabIndex = 2
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(137, 31)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(401, 21)
        Me.DcProgetto.TabIndex = 1
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(270, 58)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(137, 15)
        Me.Label24.TabIndex = 32
        Me.Label24.Text = "Field"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(8, 58)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(113, 15)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(8, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 15)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Project"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 15)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.NetTransferred)
        Me.Frame4.Controls.Add(Me.Label7)
        Me.Frame4.Controls.Add(Me.ExchangeRate)
        Me.Frame4.Controls.Add(Me.grossbirr)
        Me.Frame4.Controls.Add(Me.Label19)
        Me.Frame4.Controls.Add(Me.DataCombo3)
        Me.Frame4.Controls.Add(Me.Label8)
        Me.Frame4.Controls.Add(Me.Label18)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(2, 142)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(542, 80)
        Me.Frame4.TabIndex = 15
        Me.Frame4.TabStop = False
        '
        'NetTransferred
        '
        Me.NetTransferred.AcceptsReturn = True
        Me.NetTransferred.BackColor = System.Drawing.SystemColors.Window
        Me.NetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NetTransferred.Location = New System.Drawing.Point(434, 19)
        Me.NetTransferred.MaxLength = 0
        Me.NetTransferred.Name = "NetTransferred"
        Me.NetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NetTransferred.Size = New System.Drawing.Size(97, 20)
        Me.NetTransferred.TabIndex = 6
        Me.NetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(366, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(62, 15)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Euro Received"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ExchangeRate
        '
        Me.ExchangeRate.AcceptsReturn = True
        Me.ExchangeRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExchangeRate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExchangeRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ExchangeRate.Location = New System.Drawing.Point(435, 47)
        Me.ExchangeRate.MaxLength = 0
        Me.ExchangeRate.Name = "ExchangeRate"
        Me.ExchangeRate.ReadOnly = True
        Me.ExchangeRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExchangeRate.Size = New System.Drawing.Size(97, 20)
        Me.ExchangeRate.TabIndex = 27
        Me.ExchangeRate.TabStop = False
        Me.ExchangeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grossbirr
        '
        Me.grossbirr.AcceptsReturn = True
        Me.grossbirr.BackColor = System.Drawing.SystemColors.Window
        Me.grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grossbirr.Location = New System.Drawing.Point(240, 19)
        Me.grossbirr.MaxLength = 0
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grossbirr.Size = New System.Drawing.Size(122, 20)
        Me.grossbirr.TabIndex = 5
        Me.grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(369, 47)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(60, 15)
        Me.Label19.TabIndex = 28
        Me.Label19.Text = "Rate"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(63, 19)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(68, 21)
        Me.DataCombo3.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(134, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(97, 15)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Net received"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(8, 22)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(49, 15)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "Currency"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(415, 353)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(129, 57)
        Me.Command4.TabIndex = 13
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(1, 368)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(113, 15)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Transaction Nr."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Visible = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(1, 392)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(113, 15)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Transaction Nr."
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Visible = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-3, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(553, 29)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Cashed Donor"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TransferhqIncassoDonor
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(546, 418)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.ContoAvereDonor)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.NumerotransazioneIncasso)
        Me.Controls.Add(Me.DCBItem2)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.V_sede)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.v_progetto)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.v_Valuta)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(105, 84)
        Me.MaximizeBox = False
        Me.Name = "TransferhqIncassoDonor"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    Public WithEvents Label8 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Frame4 As GroupBox
    Public WithEvents Command4 As Button
    Public WithEvents Label4 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label21 As Label
End Class
