Partial Class TransfersHQCompensazioniCorr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransfersHQCompensazioniCorr))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.NetTransferred = New System.Windows.Forms.TextBox
		Me.CambiatiInforEuro = New System.Windows.Forms.TextBox
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.Combo7 = New System.Windows.Forms.ComboBox
		Me.Combo4 = New System.Windows.Forms.ComboBox
		Me.Descrizione = New System.Windows.Forms.TextBox
		Me.Iddate = New System.Windows.Forms.TextBox
		Me.Frame5 = New System.Windows.Forms.GroupBox
		Me.ExchangeRate = New System.Windows.Forms.TextBox
		Me.Lifo = New System.Windows.Forms.TextBox
		Me.AmountInCurrency = New System.Windows.Forms.TextBox
		Me.DataCombo1 = New System.Windows.Forms.ComboBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Frame7 = New System.Windows.Forms.GroupBox
		Me.ExchangeRate_C = New System.Windows.Forms.TextBox
		Me.DiffCambioCambiati = New System.Windows.Forms.TextBox
		Me.received = New System.Windows.Forms.TextBox
		Me.grossbirr = New System.Windows.Forms.TextBox
		Me.Bankcharges = New System.Windows.Forms.TextBox
		Me.DataCombo2 = New System.Windows.Forms.ComboBox
		Me.ComboSedeAmm1 = New System.Windows.Forms.ComboBox
		Me.ComboSede1 = New System.Windows.Forms.ComboBox
		Me.DcProgetto1 = New System.Windows.Forms.ComboBox
		Me.DcBanca2 = New System.Windows.Forms.ComboBox
		Me.DcDCambio = New System.Windows.Forms.ComboBox
		Me.DcSpese = New System.Windows.Forms.ComboBox
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label16 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label23 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label31 = New System.Windows.Forms.Label
		Me.Label32 = New System.Windows.Forms.Label
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Label30 = New System.Windows.Forms.Label
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.NumeroTransazioneGcS = New System.Windows.Forms.TextBox
		Me.NumeroTransazioneGcC = New System.Windows.Forms.TextBox
		Me.Numerotransazione_D = New System.Windows.Forms.TextBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Numerotransazione_S = New System.Windows.Forms.TextBox
		Me.Numerotransazione_C = New System.Windows.Forms.TextBox
		Me.Label26 = New System.Windows.Forms.Label
		Me.ComboSedeAmm = New System.Windows.Forms.ComboBox
		Me.ComboSede = New System.Windows.Forms.ComboBox
		Me.DcProgetto = New System.Windows.Forms.ComboBox
		Me.DCBanca1 = New System.Windows.Forms.ComboBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame5.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.SuspendLayout()
		'
		'NetTransferred
		'
		Me.NetTransferred.AcceptsReturn = True
		Me.NetTransferred.BackColor = System.Drawing.Color.White
		Me.NetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NetTransferred.Location = New System.Drawing.Point(180, 47)
		Me.NetTransferred.MaxLength = 0
		Me.NetTransferred.Name = "NetTransferred"
		Me.NetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NetTransferred.Size = New System.Drawing.Size(89, 20)
		Me.NetTransferred.TabIndex = 2
		Me.NetTransferred.TabStop = False
		Me.NetTransferred.Text = "0,00"
		Me.NetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.NetTransferred, "F10 to apply InforEuro")
		'
		'CambiatiInforEuro
		'
		Me.CambiatiInforEuro.AcceptsReturn = True
		Me.CambiatiInforEuro.BackColor = System.Drawing.Color.White
		Me.CambiatiInforEuro.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.CambiatiInforEuro.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CambiatiInforEuro.Location = New System.Drawing.Point(225, 101)
		Me.CambiatiInforEuro.MaxLength = 0
		Me.CambiatiInforEuro.Name = "CambiatiInforEuro"
		Me.CambiatiInforEuro.ReadOnly = True
		Me.CambiatiInforEuro.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CambiatiInforEuro.Size = New System.Drawing.Size(89, 20)
		Me.CambiatiInforEuro.TabIndex = 5
		Me.CambiatiInforEuro.TabStop = False
		Me.CambiatiInforEuro.Text = "0,00"
		Me.CambiatiInforEuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.CambiatiInforEuro, "F10 to apply InforEuro !!!!!")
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
		Me.ComboLingua.TabIndex = 66
		Me.ComboLingua.Text = "IT"
		'
		'Combo7
		'
		Me.Combo7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo7.Location = New System.Drawing.Point(437, 158)
		Me.Combo7.Name = "Combo7"
		Me.Combo7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo7.Size = New System.Drawing.Size(313, 21)
		Me.Combo7.TabIndex = 58
		Me.Combo7.TabStop = False
		Me.Combo7.Text = "Select"
		'
		'Combo4
		'
		Me.Combo4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo4.Location = New System.Drawing.Point(589, 158)
		Me.Combo4.Name = "Combo4"
		Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo4.Size = New System.Drawing.Size(165, 21)
		Me.Combo4.TabIndex = 57
		Me.Combo4.TabStop = False
		Me.Combo4.Text = "Select"
		Me.Combo4.Visible = False
		'
		'Descrizione
		'
		Me.Descrizione.AcceptsReturn = True
		Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
		Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Descrizione.Location = New System.Drawing.Point(119, 158)
		Me.Descrizione.MaxLength = 60
		Me.Descrizione.Name = "Descrizione"
		Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Descrizione.Size = New System.Drawing.Size(313, 20)
		Me.Descrizione.TabIndex = 6
		Me.Descrizione.Text = "Change of currency"
		'
		'Iddate
		'
		Me.Iddate.AcceptsReturn = True
		Me.Iddate.BackColor = System.Drawing.SystemColors.Window
		Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iddate.Location = New System.Drawing.Point(63, 32)
		Me.Iddate.MaxLength = 0
		Me.Iddate.Name = "Iddate"
		Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iddate.Size = New System.Drawing.Size(81, 20)
		Me.Iddate.TabIndex = 0
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add(Me.ExchangeRate)
		Me.Frame5.Controls.Add(Me.Lifo)
		Me.Frame5.Controls.Add(Me.NetTransferred)
		Me.Frame5.Controls.Add(Me.AmountInCurrency)
		Me.Frame5.Controls.Add(Me.DataCombo1)
		Me.Frame5.Controls.Add(Me.Label12)
		Me.Frame5.Controls.Add(Me.Label9)
		Me.Frame5.Controls.Add(Me.Label6)
		Me.Frame5.Controls.Add(Me.Label4)
		Me.Frame5.Controls.Add(Me.Label8)
		Me.Frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame5.Location = New System.Drawing.Point(306, 55)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame5.Size = New System.Drawing.Size(448, 76)
		Me.Frame5.TabIndex = 4
		Me.Frame5.TabStop = False
		Me.Frame5.Text = "Change"
		'
		'ExchangeRate
		'
		Me.ExchangeRate.AcceptsReturn = True
		Me.ExchangeRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ExchangeRate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ExchangeRate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ExchangeRate.Location = New System.Drawing.Point(270, 47)
		Me.ExchangeRate.MaxLength = 0
		Me.ExchangeRate.Name = "ExchangeRate"
		Me.ExchangeRate.ReadOnly = True
		Me.ExchangeRate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExchangeRate.Size = New System.Drawing.Size(81, 20)
		Me.ExchangeRate.TabIndex = 64
		Me.ExchangeRate.TabStop = False
		Me.ExchangeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Lifo
		'
		Me.Lifo.AcceptsReturn = True
		Me.Lifo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Lifo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Lifo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Lifo.Location = New System.Drawing.Point(352, 47)
		Me.Lifo.MaxLength = 0
		Me.Lifo.Name = "Lifo"
		Me.Lifo.ReadOnly = True
		Me.Lifo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lifo.Size = New System.Drawing.Size(89, 20)
		Me.Lifo.TabIndex = 62
		Me.Lifo.TabStop = False
		Me.Lifo.Text = "0,00"
		Me.Lifo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'AmountInCurrency
		'
		Me.AmountInCurrency.AcceptsReturn = True
		Me.AmountInCurrency.BackColor = System.Drawing.Color.White
		Me.AmountInCurrency.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AmountInCurrency.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AmountInCurrency.Location = New System.Drawing.Point(82, 47)
		Me.AmountInCurrency.MaxLength = 0
		Me.AmountInCurrency.Name = "AmountInCurrency"
		Me.AmountInCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AmountInCurrency.Size = New System.Drawing.Size(97, 20)
		Me.AmountInCurrency.TabIndex = 1
		Me.AmountInCurrency.TabStop = False
		Me.AmountInCurrency.Text = "0,00"
		Me.AmountInCurrency.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(8, 46)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(73, 21)
		Me.DataCombo1.TabIndex = 0
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(270, 8)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(81, 36)
		Me.Label12.TabIndex = 65
		Me.Label12.Text = "Exchange Rate"
		Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(352, 8)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(89, 36)
		Me.Label9.TabIndex = 63
		Me.Label9.Text = "Contra Value LiFo  in Euro"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(82, 8)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(97, 36)
		Me.Label6.TabIndex = 42
		Me.Label6.Text = "Amount in Currency"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(8, 27)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(68, 17)
		Me.Label4.TabIndex = 41
		Me.Label4.Text = "Currency"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(180, 8)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(89, 36)
		Me.Label8.TabIndex = 40
		Me.Label8.Text = "Contra Value in Euro "
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Frame7
		'
		Me.Frame7.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Frame7.Controls.Add(Me.ExchangeRate_C)
		Me.Frame7.Controls.Add(Me.CambiatiInforEuro)
		Me.Frame7.Controls.Add(Me.DiffCambioCambiati)
		Me.Frame7.Controls.Add(Me.received)
		Me.Frame7.Controls.Add(Me.grossbirr)
		Me.Frame7.Controls.Add(Me.Bankcharges)
		Me.Frame7.Controls.Add(Me.DataCombo2)
		Me.Frame7.Controls.Add(Me.ComboSedeAmm1)
		Me.Frame7.Controls.Add(Me.ComboSede1)
		Me.Frame7.Controls.Add(Me.DcProgetto1)
		Me.Frame7.Controls.Add(Me.DcBanca2)
		Me.Frame7.Controls.Add(Me.DcDCambio)
		Me.Frame7.Controls.Add(Me.DcSpese)
		Me.Frame7.Controls.Add(Me.Label19)
		Me.Frame7.Controls.Add(Me.Label16)
		Me.Frame7.Controls.Add(Me.Label3)
		Me.Frame7.Controls.Add(Me.Label11)
		Me.Frame7.Controls.Add(Me.Label20)
		Me.Frame7.Controls.Add(Me.Label23)
		Me.Frame7.Controls.Add(Me.Label24)
		Me.Frame7.Controls.Add(Me.Label25)
		Me.Frame7.Controls.Add(Me.Label31)
		Me.Frame7.Controls.Add(Me.Label32)
		Me.Frame7.Controls.Add(Me.Label18)
		Me.Frame7.Controls.Add(Me.Label17)
		Me.Frame7.Controls.Add(Me.Label30)
		Me.Frame7.ForeColor = System.Drawing.Color.White
		Me.Frame7.Location = New System.Drawing.Point(7, 202)
		Me.Frame7.Name = "Frame7"
		Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame7.Size = New System.Drawing.Size(747, 223)
		Me.Frame7.TabIndex = 7
		Me.Frame7.TabStop = False
		Me.Frame7.Text = "Currency received"
		'
		'ExchangeRate_C
		'
		Me.ExchangeRate_C.AcceptsReturn = True
		Me.ExchangeRate_C.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ExchangeRate_C.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ExchangeRate_C.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ExchangeRate_C.Location = New System.Drawing.Point(597, 101)
		Me.ExchangeRate_C.MaxLength = 0
		Me.ExchangeRate_C.Name = "ExchangeRate_C"
		Me.ExchangeRate_C.ReadOnly = True
		Me.ExchangeRate_C.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExchangeRate_C.Size = New System.Drawing.Size(89, 20)
		Me.ExchangeRate_C.TabIndex = 51
		Me.ExchangeRate_C.TabStop = False
		Me.ExchangeRate_C.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DiffCambioCambiati
		'
		Me.DiffCambioCambiati.AcceptsReturn = True
		Me.DiffCambioCambiati.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DiffCambioCambiati.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DiffCambioCambiati.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DiffCambioCambiati.Location = New System.Drawing.Point(314, 101)
		Me.DiffCambioCambiati.MaxLength = 0
		Me.DiffCambioCambiati.Name = "DiffCambioCambiati"
		Me.DiffCambioCambiati.ReadOnly = True
		Me.DiffCambioCambiati.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DiffCambioCambiati.Size = New System.Drawing.Size(89, 20)
		Me.DiffCambioCambiati.TabIndex = 14
		Me.DiffCambioCambiati.TabStop = False
		Me.DiffCambioCambiati.Text = "0,00"
		Me.DiffCambioCambiati.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'received
		'
		Me.received.AcceptsReturn = True
		Me.received.BackColor = System.Drawing.SystemColors.Window
		Me.received.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.received.ForeColor = System.Drawing.SystemColors.WindowText
		Me.received.Location = New System.Drawing.Point(500, 101)
		Me.received.MaxLength = 0
		Me.received.Name = "received"
		Me.received.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.received.Size = New System.Drawing.Size(97, 20)
		Me.received.TabIndex = 7
		Me.received.TabStop = False
		Me.received.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'grossbirr
		'
		Me.grossbirr.AcceptsReturn = True
		Me.grossbirr.BackColor = System.Drawing.SystemColors.Window
		Me.grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.grossbirr.Location = New System.Drawing.Point(128, 101)
		Me.grossbirr.MaxLength = 0
		Me.grossbirr.Name = "grossbirr"
		Me.grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grossbirr.Size = New System.Drawing.Size(97, 20)
		Me.grossbirr.TabIndex = 4
		Me.grossbirr.TabStop = False
		Me.grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Bankcharges
		'
		Me.Bankcharges.AcceptsReturn = True
		Me.Bankcharges.BackColor = System.Drawing.SystemColors.Window
		Me.Bankcharges.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Bankcharges.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Bankcharges.Location = New System.Drawing.Point(403, 101)
		Me.Bankcharges.MaxLength = 0
		Me.Bankcharges.Name = "Bankcharges"
		Me.Bankcharges.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Bankcharges.Size = New System.Drawing.Size(97, 20)
		Me.Bankcharges.TabIndex = 6
		Me.Bankcharges.TabStop = False
		Me.Bankcharges.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataCombo2
		'
		Me.DataCombo2.FormattingEnabled = True
		Me.DataCombo2.Location = New System.Drawing.Point(56, 101)
		Me.DataCombo2.Name = "DataCombo2"
		Me.DataCombo2.Size = New System.Drawing.Size(73, 21)
		Me.DataCombo2.TabIndex = 3
		'
		'ComboSedeAmm1
		'
		Me.ComboSedeAmm1.FormattingEnabled = True
		Me.ComboSedeAmm1.Location = New System.Drawing.Point(392, 45)
		Me.ComboSedeAmm1.Name = "ComboSedeAmm1"
		Me.ComboSedeAmm1.Size = New System.Drawing.Size(200, 21)
		Me.ComboSedeAmm1.TabIndex = 2
		'
		'ComboSede1
		'
		Me.ComboSede1.FormattingEnabled = True
		Me.ComboSede1.Location = New System.Drawing.Point(128, 45)
		Me.ComboSede1.Name = "ComboSede1"
		Me.ComboSede1.Size = New System.Drawing.Size(200, 21)
		Me.ComboSede1.TabIndex = 1
		'
		'DcProgetto1
		'
		Me.DcProgetto1.FormattingEnabled = True
		Me.DcProgetto1.Location = New System.Drawing.Point(128, 16)
		Me.DcProgetto1.Name = "DcProgetto1"
		Me.DcProgetto1.Size = New System.Drawing.Size(465, 21)
		Me.DcProgetto1.TabIndex = 0
		'
		'DcBanca2
		'
		Me.DcBanca2.FormattingEnabled = True
		Me.DcBanca2.Location = New System.Drawing.Point(128, 131)
		Me.DcBanca2.Name = "DcBanca2"
		Me.DcBanca2.Size = New System.Drawing.Size(377, 21)
		Me.DcBanca2.TabIndex = 8
		'
		'DcDCambio
		'
		Me.DcDCambio.FormattingEnabled = True
		Me.DcDCambio.Location = New System.Drawing.Point(128, 179)
		Me.DcDCambio.Name = "DcDCambio"
		Me.DcDCambio.Size = New System.Drawing.Size(377, 21)
		Me.DcDCambio.TabIndex = 10
		'
		'DcSpese
		'
		Me.DcSpese.FormattingEnabled = True
		Me.DcSpese.Location = New System.Drawing.Point(128, 155)
		Me.DcSpese.Name = "DcSpese"
		Me.DcSpese.Size = New System.Drawing.Size(377, 21)
		Me.DcSpese.TabIndex = 9
		'
		'Label19
		'
		Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label19.ForeColor = System.Drawing.Color.White
		Me.Label19.Location = New System.Drawing.Point(600, 64)
		Me.Label19.Name = "Label19"
		Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label19.Size = New System.Drawing.Size(89, 37)
		Me.Label19.TabIndex = 52
		Me.Label19.Text = "Exchange Rate"
		Me.Label19.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label16
		'
		Me.Label16.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.ForeColor = System.Drawing.Color.White
		Me.Label16.Location = New System.Drawing.Point(8, 19)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(113, 15)
		Me.Label16.TabIndex = 50
		Me.Label16.Text = "Project"
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.White
		Me.Label3.Location = New System.Drawing.Point(8, 48)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(113, 15)
		Me.Label3.TabIndex = 49
		Me.Label3.Text = "Branch"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.White
		Me.Label11.Location = New System.Drawing.Point(334, 48)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(51, 15)
		Me.Label11.TabIndex = 48
		Me.Label11.Text = "Field"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label20
		'
		Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label20.ForeColor = System.Drawing.Color.White
		Me.Label20.Location = New System.Drawing.Point(128, 72)
		Me.Label20.Name = "Label20"
		Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label20.Size = New System.Drawing.Size(97, 29)
		Me.Label20.TabIndex = 38
		Me.Label20.Text = "Received"
		Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label23
		'
		Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label23.ForeColor = System.Drawing.Color.White
		Me.Label23.Location = New System.Drawing.Point(56, 72)
		Me.Label23.Name = "Label23"
		Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label23.Size = New System.Drawing.Size(73, 29)
		Me.Label23.TabIndex = 37
		Me.Label23.Text = "Currency"
		Me.Label23.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.White
		Me.Label24.Location = New System.Drawing.Point(8, 158)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(113, 15)
		Me.Label24.TabIndex = 36
		Me.Label24.Text = "Expenditure"
		Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(8, 134)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(113, 15)
		Me.Label25.TabIndex = 35
		Me.Label25.Text = "Credit to"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label31
		'
		Me.Label31.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label31.ForeColor = System.Drawing.Color.White
		Me.Label31.Location = New System.Drawing.Point(314, 72)
		Me.Label31.Name = "Label31"
		Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label31.Size = New System.Drawing.Size(89, 29)
		Me.Label31.TabIndex = 33
		Me.Label31.Text = "Difference"
		Me.Label31.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label32
		'
		Me.Label32.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label32.ForeColor = System.Drawing.Color.White
		Me.Label32.Location = New System.Drawing.Point(233, 72)
		Me.Label32.Name = "Label32"
		Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label32.Size = New System.Drawing.Size(81, 29)
		Me.Label32.TabIndex = 32
		Me.Label32.Text = "InforEuro"
		Me.Label32.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label18
		'
		Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.ForeColor = System.Drawing.Color.White
		Me.Label18.Location = New System.Drawing.Point(403, 64)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(97, 37)
		Me.Label18.TabIndex = 31
		Me.Label18.Text = "Local Expenditure"
		Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.Color.White
		Me.Label17.Location = New System.Drawing.Point(500, 72)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(97, 29)
		Me.Label17.TabIndex = 30
		Me.Label17.Text = "Net received"
		Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label30
		'
		Me.Label30.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label30.ForeColor = System.Drawing.Color.White
		Me.Label30.Location = New System.Drawing.Point(8, 182)
		Me.Label30.Name = "Label30"
		Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label30.Size = New System.Drawing.Size(113, 15)
		Me.Label30.TabIndex = 29
		Me.Label30.Text = "Change difference"
		Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.Check2)
		Me.Frame4.Controls.Add(Me.NumeroTransazioneGcS)
		Me.Frame4.Controls.Add(Me.NumeroTransazioneGcC)
		Me.Frame4.Controls.Add(Me.Numerotransazione_D)
		Me.Frame4.Controls.Add(Me.Command4)
		Me.Frame4.Controls.Add(Me.Command1)
		Me.Frame4.Controls.Add(Me.Numerotransazione_S)
		Me.Frame4.Controls.Add(Me.Numerotransazione_C)
		Me.Frame4.Controls.Add(Me.Label26)
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(7, 431)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(747, 81)
		Me.Frame4.TabIndex = 8
		Me.Frame4.TabStop = False
		'
		'Check2
		'
		Me.Check2.BackColor = System.Drawing.SystemColors.Control
		Me.Check2.Checked = True
		Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(408, 38)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(17, 17)
		Me.Check2.TabIndex = 56
		Me.Check2.UseVisualStyleBackColor = False
		'
		'NumeroTransazioneGcS
		'
		Me.NumeroTransazioneGcS.AcceptsReturn = True
		Me.NumeroTransazioneGcS.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.NumeroTransazioneGcS.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NumeroTransazioneGcS.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NumeroTransazioneGcS.Location = New System.Drawing.Point(312, 36)
		Me.NumeroTransazioneGcS.MaxLength = 0
		Me.NumeroTransazioneGcS.Name = "NumeroTransazioneGcS"
		Me.NumeroTransazioneGcS.ReadOnly = True
		Me.NumeroTransazioneGcS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NumeroTransazioneGcS.Size = New System.Drawing.Size(65, 20)
		Me.NumeroTransazioneGcS.TabIndex = 55
		Me.NumeroTransazioneGcS.TabStop = False
		'
		'NumeroTransazioneGcC
		'
		Me.NumeroTransazioneGcC.AcceptsReturn = True
		Me.NumeroTransazioneGcC.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.NumeroTransazioneGcC.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NumeroTransazioneGcC.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NumeroTransazioneGcC.Location = New System.Drawing.Point(248, 36)
		Me.NumeroTransazioneGcC.MaxLength = 0
		Me.NumeroTransazioneGcC.Name = "NumeroTransazioneGcC"
		Me.NumeroTransazioneGcC.ReadOnly = True
		Me.NumeroTransazioneGcC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NumeroTransazioneGcC.Size = New System.Drawing.Size(65, 20)
		Me.NumeroTransazioneGcC.TabIndex = 54
		Me.NumeroTransazioneGcC.TabStop = False
		'
		'Numerotransazione_D
		'
		Me.Numerotransazione_D.AcceptsReturn = True
		Me.Numerotransazione_D.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Numerotransazione_D.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Numerotransazione_D.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Numerotransazione_D.Location = New System.Drawing.Point(184, 36)
		Me.Numerotransazione_D.MaxLength = 0
		Me.Numerotransazione_D.Name = "Numerotransazione_D"
		Me.Numerotransazione_D.ReadOnly = True
		Me.Numerotransazione_D.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Numerotransazione_D.Size = New System.Drawing.Size(65, 20)
		Me.Numerotransazione_D.TabIndex = 53
		Me.Numerotransazione_D.TabStop = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(594, 18)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(137, 57)
		Me.Command4.TabIndex = 26
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.Enabled = False
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(450, 18)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(137, 57)
		Me.Command1.TabIndex = 0
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Numerotransazione_S
		'
		Me.Numerotransazione_S.AcceptsReturn = True
		Me.Numerotransazione_S.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Numerotransazione_S.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Numerotransazione_S.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Numerotransazione_S.Location = New System.Drawing.Point(56, 36)
		Me.Numerotransazione_S.MaxLength = 0
		Me.Numerotransazione_S.Name = "Numerotransazione_S"
		Me.Numerotransazione_S.ReadOnly = True
		Me.Numerotransazione_S.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Numerotransazione_S.Size = New System.Drawing.Size(65, 20)
		Me.Numerotransazione_S.TabIndex = 25
		Me.Numerotransazione_S.TabStop = False
		'
		'Numerotransazione_C
		'
		Me.Numerotransazione_C.AcceptsReturn = True
		Me.Numerotransazione_C.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Numerotransazione_C.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Numerotransazione_C.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Numerotransazione_C.Location = New System.Drawing.Point(120, 36)
		Me.Numerotransazione_C.MaxLength = 0
		Me.Numerotransazione_C.Name = "Numerotransazione_C"
		Me.Numerotransazione_C.ReadOnly = True
		Me.Numerotransazione_C.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Numerotransazione_C.Size = New System.Drawing.Size(65, 20)
		Me.Numerotransazione_C.TabIndex = 24
		Me.Numerotransazione_C.TabStop = False
		'
		'Label26
		'
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label26.Location = New System.Drawing.Point(8, 39)
		Me.Label26.Name = "Label26"
		Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label26.Size = New System.Drawing.Size(49, 15)
		Me.Label26.TabIndex = 27
		Me.Label26.Text = "Rkd Nr."
		Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'ComboSedeAmm
		'
		Me.ComboSedeAmm.FormattingEnabled = True
		Me.ComboSedeAmm.Location = New System.Drawing.Point(63, 100)
		Me.ComboSedeAmm.Name = "ComboSedeAmm"
		Me.ComboSedeAmm.Size = New System.Drawing.Size(209, 21)
		Me.ComboSedeAmm.TabIndex = 3
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(63, 66)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(209, 21)
		Me.ComboSede.TabIndex = 2
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(232, 32)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(488, 21)
		Me.DcProgetto.TabIndex = 1
		'
		'DCBanca1
		'
		Me.DCBanca1.FormattingEnabled = True
		Me.DCBanca1.Location = New System.Drawing.Point(119, 134)
		Me.DCBanca1.Name = "DCBanca1"
		Me.DCBanca1.Size = New System.Drawing.Size(635, 21)
		Me.DCBanca1.TabIndex = 5
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(461, 156)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(133, 24)
		Me.Label13.TabIndex = 61
		Me.Label13.Text = "Account"
		Me.Label13.Visible = False
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label14.Location = New System.Drawing.Point(7, 137)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(106, 15)
		Me.Label14.TabIndex = 60
		Me.Label14.Text = "Debit to"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(7, 161)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(106, 15)
		Me.Label5.TabIndex = 59
		Me.Label5.Text = "Description"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(7, 35)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(57, 15)
		Me.Label1.TabIndex = 46
		Me.Label1.Text = "Date"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(150, 35)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(83, 15)
		Me.Label2.TabIndex = 45
		Me.Label2.Text = "Project"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label22.Location = New System.Drawing.Point(7, 69)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(57, 15)
		Me.Label22.TabIndex = 44
		Me.Label22.Text = "Branch"
		Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(7, 103)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(57, 15)
		Me.Label10.TabIndex = 43
		Me.Label10.Text = "Field"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-100, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(961, 29)
		Me.Label21.TabIndex = 21
		Me.Label21.Text = "Compensazioni"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'TransfersHQCompensazioniCorr
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(761, 522)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Combo4)
		Me.Controls.Add(Me.Descrizione)
		Me.Controls.Add(Me.Iddate)
		Me.Controls.Add(Me.Frame5)
		Me.Controls.Add(Me.Frame7)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.ComboSedeAmm)
		Me.Controls.Add(Me.ComboSede)
		Me.Controls.Add(Me.DcProgetto)
		Me.Controls.Add(Me.DCBanca1)
		Me.Controls.Add(Me.Label14)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label22)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.Combo7)
		Me.Controls.Add(Me.Label13)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(65, -8)
		Me.MaximizeBox = False
		Me.Name = "TransfersHQCompensazioniCorr"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame5.ResumeLayout(False)
		Me.Frame5.PerformLayout()
		Me.Frame7.ResumeLayout(False)
		Me.Frame7.PerformLayout()
		Me.Frame4.ResumeLayout(False)
		Me.Frame4.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
