Partial Class TransfersALocoCorrezione
	Inherits System.Windows.Forms.Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransfersALocoCorrezione))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.NettoValuta = New System.Windows.Forms.TextBox
		Me.TransfersChargeValuta = New System.Windows.Forms.TextBox
		Me.ExchangeRate = New System.Windows.Forms.TextBox
		Me.AmountInCurrency = New System.Windows.Forms.TextBox
		Me.DataCombo2 = New System.Windows.Forms.ComboBox
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label16 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Idsede_1 = New System.Windows.Forms.TextBox
		Me.Descrizione = New System.Windows.Forms.TextBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.grossTransferred = New System.Windows.Forms.TextBox
		Me.Transfercharges = New System.Windows.Forms.TextBox
		Me.NetTransferred = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Combo4 = New System.Windows.Forms.TextBox
		Me.Iddate = New System.Windows.Forms.TextBox
		Me.Numerotransazione = New System.Windows.Forms.TextBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.v_progetto = New System.Windows.Forms.TextBox
		Me.v_Valuta = New System.Windows.Forms.TextBox
		Me.DataCombo4 = New System.Windows.Forms.ComboBox
		Me.DCBanca1 = New System.Windows.Forms.ComboBox
		Me.DcSpese = New System.Windows.Forms.ComboBox
		Me.ComboSedeAmm = New System.Windows.Forms.ComboBox
		Me.ComboSede = New System.Windows.Forms.ComboBox
		Me.DcProgetto = New System.Windows.Forms.ComboBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label27 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.NettoValuta)
		Me.Frame2.Controls.Add(Me.TransfersChargeValuta)
		Me.Frame2.Controls.Add(Me.ExchangeRate)
		Me.Frame2.Controls.Add(Me.AmountInCurrency)
		Me.Frame2.Controls.Add(Me.DataCombo2)
		Me.Frame2.Controls.Add(Me.Label10)
		Me.Frame2.Controls.Add(Me.Label4)
		Me.Frame2.Controls.Add(Me.Label9)
		Me.Frame2.Controls.Add(Me.Label16)
		Me.Frame2.Controls.Add(Me.Label8)
		Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame2.Location = New System.Drawing.Point(11, 138)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(545, 65)
		Me.Frame2.TabIndex = 6
		Me.Frame2.TabStop = False
		'
		'NettoValuta
		'
		Me.NettoValuta.AcceptsReturn = True
		Me.NettoValuta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.NettoValuta.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NettoValuta.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NettoValuta.Location = New System.Drawing.Point(440, 33)
		Me.NettoValuta.MaxLength = 0
		Me.NettoValuta.Name = "NettoValuta"
		Me.NettoValuta.ReadOnly = True
		Me.NettoValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NettoValuta.Size = New System.Drawing.Size(97, 20)
		Me.NettoValuta.TabIndex = 41
		Me.NettoValuta.TabStop = False
		Me.NettoValuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TransfersChargeValuta
		'
		Me.TransfersChargeValuta.AcceptsReturn = True
		Me.TransfersChargeValuta.BackColor = System.Drawing.SystemColors.Window
		Me.TransfersChargeValuta.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TransfersChargeValuta.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TransfersChargeValuta.Location = New System.Drawing.Point(305, 33)
		Me.TransfersChargeValuta.MaxLength = 0
		Me.TransfersChargeValuta.Name = "TransfersChargeValuta"
		Me.TransfersChargeValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TransfersChargeValuta.Size = New System.Drawing.Size(96, 20)
		Me.TransfersChargeValuta.TabIndex = 3
		Me.TransfersChargeValuta.Text = "0,00"
		Me.TransfersChargeValuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ExchangeRate
		'
		Me.ExchangeRate.AcceptsReturn = True
		Me.ExchangeRate.BackColor = System.Drawing.SystemColors.Window
		Me.ExchangeRate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ExchangeRate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ExchangeRate.Location = New System.Drawing.Point(205, 33)
		Me.ExchangeRate.MaxLength = 0
		Me.ExchangeRate.Name = "ExchangeRate"
		Me.ExchangeRate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExchangeRate.Size = New System.Drawing.Size(97, 20)
		Me.ExchangeRate.TabIndex = 2
		Me.ExchangeRate.Text = "0,00"
		Me.ExchangeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'AmountInCurrency
		'
		Me.AmountInCurrency.AcceptsReturn = True
		Me.AmountInCurrency.BackColor = System.Drawing.SystemColors.Window
		Me.AmountInCurrency.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AmountInCurrency.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AmountInCurrency.Location = New System.Drawing.Point(80, 33)
		Me.AmountInCurrency.MaxLength = 0
		Me.AmountInCurrency.Name = "AmountInCurrency"
		Me.AmountInCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AmountInCurrency.Size = New System.Drawing.Size(119, 20)
		Me.AmountInCurrency.TabIndex = 1
		Me.AmountInCurrency.Text = "0,00"
		Me.AmountInCurrency.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataCombo2
		'
		Me.DataCombo2.FormattingEnabled = True
		Me.DataCombo2.Location = New System.Drawing.Point(4, 33)
		Me.DataCombo2.Name = "DataCombo2"
		Me.DataCombo2.Size = New System.Drawing.Size(73, 21)
		Me.DataCombo2.TabIndex = 0
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(440, 14)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(97, 15)
		Me.Label10.TabIndex = 47
		Me.Label10.Text = "Net sent"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(308, 14)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(96, 15)
		Me.Label4.TabIndex = 46
		Me.Label4.Text = "Expend. in Italy"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(205, 14)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(97, 15)
		Me.Label9.TabIndex = 45
		Me.Label9.Text = "Change to Euro"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label16
		'
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label16.Location = New System.Drawing.Point(86, 14)
		Me.Label16.Name = "Label16"
		Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label16.Size = New System.Drawing.Size(119, 15)
		Me.Label16.TabIndex = 44
		Me.Label16.Text = "Charge in Curr"
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(4, 14)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(73, 15)
		Me.Label8.TabIndex = 43
		Me.Label8.Text = "Currency"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Idsede_1
		'
		Me.Idsede_1.AcceptsReturn = True
		Me.Idsede_1.BackColor = System.Drawing.Color.Red
		Me.Idsede_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Idsede_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Idsede_1.Location = New System.Drawing.Point(351, 0)
		Me.Idsede_1.MaxLength = 0
		Me.Idsede_1.Name = "Idsede_1"
		Me.Idsede_1.ReadOnly = True
		Me.Idsede_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Idsede_1.Size = New System.Drawing.Size(65, 20)
		Me.Idsede_1.TabIndex = 35
		Me.Idsede_1.TabStop = False
		Me.Idsede_1.Visible = False
		'
		'Descrizione
		'
		Me.Descrizione.AcceptsReturn = True
		Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
		Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Descrizione.Location = New System.Drawing.Point(116, 110)
		Me.Descrizione.MaxLength = 60
		Me.Descrizione.Name = "Descrizione"
		Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Descrizione.Size = New System.Drawing.Size(440, 20)
		Me.Descrizione.TabIndex = 4
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.grossTransferred)
		Me.Frame1.Controls.Add(Me.Transfercharges)
		Me.Frame1.Controls.Add(Me.NetTransferred)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame1.Location = New System.Drawing.Point(11, 209)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(369, 66)
		Me.Frame1.TabIndex = 7
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Euro"
		'
		'grossTransferred
		'
		Me.grossTransferred.AcceptsReturn = True
		Me.grossTransferred.BackColor = System.Drawing.SystemColors.Window
		Me.grossTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.grossTransferred.ForeColor = System.Drawing.SystemColors.WindowText
		Me.grossTransferred.Location = New System.Drawing.Point(8, 32)
		Me.grossTransferred.MaxLength = 0
		Me.grossTransferred.Name = "grossTransferred"
		Me.grossTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grossTransferred.Size = New System.Drawing.Size(108, 20)
		Me.grossTransferred.TabIndex = 1
		Me.grossTransferred.Text = "0,00"
		Me.grossTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Transfercharges
		'
		Me.Transfercharges.AcceptsReturn = True
		Me.Transfercharges.BackColor = System.Drawing.SystemColors.Window
		Me.Transfercharges.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Transfercharges.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Transfercharges.Location = New System.Drawing.Point(116, 32)
		Me.Transfercharges.MaxLength = 0
		Me.Transfercharges.Name = "Transfercharges"
		Me.Transfercharges.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Transfercharges.Size = New System.Drawing.Size(107, 20)
		Me.Transfercharges.TabIndex = 2
		Me.Transfercharges.Text = "0,00"
		Me.Transfercharges.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'NetTransferred
		'
		Me.NetTransferred.AcceptsReturn = True
		Me.NetTransferred.BackColor = System.Drawing.SystemColors.Window
		Me.NetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NetTransferred.Location = New System.Drawing.Point(223, 32)
		Me.NetTransferred.MaxLength = 0
		Me.NetTransferred.Name = "NetTransferred"
		Me.NetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NetTransferred.Size = New System.Drawing.Size(97, 20)
		Me.NetTransferred.TabIndex = 3
		Me.NetTransferred.Text = "0,00"
		Me.NetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(8, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(108, 15)
		Me.Label3.TabIndex = 18
		Me.Label3.Text = "Gross charged"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(116, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(107, 15)
		Me.Label5.TabIndex = 17
		Me.Label5.Text = "Expend. in Italy"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(223, 16)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(97, 15)
		Me.Label7.TabIndex = 16
		Me.Label7.Text = "Net Euro Sent"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Combo4
		'
		Me.Combo4.AcceptsReturn = True
		Me.Combo4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo4.Location = New System.Drawing.Point(8, 398)
		Me.Combo4.MaxLength = 0
		Me.Combo4.Name = "Combo4"
		Me.Combo4.ReadOnly = True
		Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo4.Size = New System.Drawing.Size(419, 20)
		Me.Combo4.TabIndex = 11
		Me.Combo4.TabStop = False
		'
		'Iddate
		'
		Me.Iddate.AcceptsReturn = True
		Me.Iddate.BackColor = System.Drawing.SystemColors.Window
		Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iddate.Location = New System.Drawing.Point(116, 39)
		Me.Iddate.MaxLength = 10
		Me.Iddate.Name = "Iddate"
		Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iddate.Size = New System.Drawing.Size(69, 20)
		Me.Iddate.TabIndex = 0
		'
		'Numerotransazione
		'
		Me.Numerotransazione.AcceptsReturn = True
		Me.Numerotransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Numerotransazione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Numerotransazione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Numerotransazione.Location = New System.Drawing.Point(433, 398)
		Me.Numerotransazione.MaxLength = 0
		Me.Numerotransazione.Name = "Numerotransazione"
		Me.Numerotransazione.ReadOnly = True
		Me.Numerotransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Numerotransazione.Size = New System.Drawing.Size(123, 20)
		Me.Numerotransazione.TabIndex = 9
		Me.Numerotransazione.TabStop = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(440, 425)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(113, 64)
		Me.Command4.TabIndex = 8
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
		Me.Command1.Location = New System.Drawing.Point(328, 425)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(113, 64)
		Me.Command1.TabIndex = 11
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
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
		Me.ComboLingua.TabIndex = 5
		Me.ComboLingua.Text = "IT"
		'
		'v_progetto
		'
		Me.v_progetto.AcceptsReturn = True
		Me.v_progetto.BackColor = System.Drawing.Color.Red
		Me.v_progetto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.v_progetto.Enabled = False
		Me.v_progetto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.v_progetto.Location = New System.Drawing.Point(343, 0)
		Me.v_progetto.MaxLength = 0
		Me.v_progetto.Name = "v_progetto"
		Me.v_progetto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.v_progetto.Size = New System.Drawing.Size(73, 20)
		Me.v_progetto.TabIndex = 4
		Me.v_progetto.Visible = False
		'
		'v_Valuta
		'
		Me.v_Valuta.AcceptsReturn = True
		Me.v_Valuta.BackColor = System.Drawing.Color.Red
		Me.v_Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.v_Valuta.Enabled = False
		Me.v_Valuta.ForeColor = System.Drawing.SystemColors.WindowText
		Me.v_Valuta.Location = New System.Drawing.Point(343, 0)
		Me.v_Valuta.MaxLength = 0
		Me.v_Valuta.Name = "v_Valuta"
		Me.v_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.v_Valuta.Size = New System.Drawing.Size(73, 20)
		Me.v_Valuta.TabIndex = 3
		Me.v_Valuta.Visible = False
		'
		'DataCombo4
		'
		Me.DataCombo4.FormattingEnabled = True
		Me.DataCombo4.Location = New System.Drawing.Point(154, 341)
		Me.DataCombo4.Name = "DataCombo4"
		Me.DataCombo4.Size = New System.Drawing.Size(394, 21)
		Me.DataCombo4.TabIndex = 10
		'
		'DCBanca1
		'
		Me.DCBanca1.FormattingEnabled = True
		Me.DCBanca1.Location = New System.Drawing.Point(154, 281)
		Me.DCBanca1.Name = "DCBanca1"
		Me.DCBanca1.Size = New System.Drawing.Size(394, 21)
		Me.DCBanca1.TabIndex = 8
		'
		'DcSpese
		'
		Me.DcSpese.FormattingEnabled = True
		Me.DcSpese.Location = New System.Drawing.Point(154, 311)
		Me.DcSpese.Name = "DcSpese"
		Me.DcSpese.Size = New System.Drawing.Size(394, 21)
		Me.DcSpese.TabIndex = 9
		'
		'ComboSedeAmm
		'
		Me.ComboSedeAmm.FormattingEnabled = True
		Me.ComboSedeAmm.Location = New System.Drawing.Point(411, 86)
		Me.ComboSedeAmm.Name = "ComboSedeAmm"
		Me.ComboSedeAmm.Size = New System.Drawing.Size(145, 21)
		Me.ComboSedeAmm.TabIndex = 3
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(116, 86)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(145, 21)
		Me.ComboSede.TabIndex = 2
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(116, 61)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(337, 21)
		Me.DcProgetto.TabIndex = 1
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(433, 381)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(123, 15)
		Me.Label11.TabIndex = 36
		Me.Label11.Text = "Transaction Nr."
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(5, 113)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(105, 15)
		Me.Label6.TabIndex = 34
		Me.Label6.Text = "Description"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label20
		'
		Me.Label20.BackColor = System.Drawing.SystemColors.Control
		Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label20.Location = New System.Drawing.Point(8, 381)
		Me.Label20.Name = "Label20"
		Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label20.Size = New System.Drawing.Size(177, 15)
		Me.Label20.TabIndex = 33
		Me.Label20.Text = "Account funds transfer"
		Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label24.Location = New System.Drawing.Point(264, 89)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(140, 15)
		Me.Label24.TabIndex = 32
		Me.Label24.Text = "Field"
		Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(5, 42)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(105, 15)
		Me.Label1.TabIndex = 31
		Me.Label1.Text = "Date"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(5, 64)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(105, 15)
		Me.Label2.TabIndex = 30
		Me.Label2.Text = "Project"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label22.Location = New System.Drawing.Point(5, 89)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(105, 15)
		Me.Label22.TabIndex = 29
		Me.Label22.Text = "Branch"
		Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label27
		'
		Me.Label27.BackColor = System.Drawing.SystemColors.Control
		Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label27.Location = New System.Drawing.Point(10, 344)
		Me.Label27.Name = "Label27"
		Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label27.Size = New System.Drawing.Size(127, 15)
		Me.Label27.TabIndex = 28
		Me.Label27.Text = "BADGE"
		Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(10, 314)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(127, 15)
		Me.Label12.TabIndex = 27
		Me.Label12.Text = "Expense account"
		Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(11, 284)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(127, 15)
		Me.Label13.TabIndex = 26
		Me.Label13.Text = "Account to be debited"
		Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(- 12, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(585, 29)
		Me.Label21.TabIndex = 2
		Me.Label21.Text = "Transfer to project"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'TransfersALocoCorrezione
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(560, 501)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Idsede_1)
		Me.Controls.Add(Me.Descrizione)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Combo4)
		Me.Controls.Add(Me.Iddate)
		Me.Controls.Add(Me.Numerotransazione)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.v_progetto)
		Me.Controls.Add(Me.v_Valuta)
		Me.Controls.Add(Me.DataCombo4)
		Me.Controls.Add(Me.DCBanca1)
		Me.Controls.Add(Me.DcSpese)
		Me.Controls.Add(Me.ComboSedeAmm)
		Me.Controls.Add(Me.ComboSede)
		Me.Controls.Add(Me.DcProgetto)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label20)
		Me.Controls.Add(Me.Label24)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label22)
		Me.Controls.Add(Me.Label27)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(105, 84)
		Me.MaximizeBox = False
		Me.Name = "TransfersALocoCorrezione"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
