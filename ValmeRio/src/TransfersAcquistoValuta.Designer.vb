<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransfersAcquistoValuta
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
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents NettoCambiato As System.Windows.Forms.TextBox
	Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
	Public WithEvents AmountInEuro As System.Windows.Forms.TextBox
	Public WithEvents Iddate As System.Windows.Forms.TextBox
	Public WithEvents Bankcharges As System.Windows.Forms.TextBox
	Public WithEvents grossbirr As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
	Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
	Public WithEvents DcSpese As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransfersAcquistoValuta))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.NettoCambiato = New System.Windows.Forms.TextBox()
        Me.Numerotransazione_S = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Numerotransazione_C = New System.Windows.Forms.TextBox()
        Me.AmountInEuro = New System.Windows.Forms.TextBox()
        Me.Iddate = New System.Windows.Forms.TextBox()
        Me.Bankcharges = New System.Windows.Forms.TextBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.DCBanca1 = New System.Windows.Forms.ComboBox()
        Me.DcBanca2 = New System.Windows.Forms.ComboBox()
        Me.DcSpese = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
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
        Me.ComboLingua.TabIndex = 33
        Me.ComboLingua.Text = "IT"
        '
        'NettoCambiato
        '
        Me.NettoCambiato.AcceptsReturn = True
        Me.NettoCambiato.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NettoCambiato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NettoCambiato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NettoCambiato.Location = New System.Drawing.Point(8, 203)
        Me.NettoCambiato.MaxLength = 0
        Me.NettoCambiato.Name = "NettoCambiato"
        Me.NettoCambiato.ReadOnly = True
        Me.NettoCambiato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NettoCambiato.Size = New System.Drawing.Size(97, 20)
        Me.NettoCambiato.TabIndex = 13
        Me.NettoCambiato.TabStop = False
        Me.NettoCambiato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Numerotransazione_S
        '
        Me.Numerotransazione_S.AcceptsReturn = True
        Me.Numerotransazione_S.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Numerotransazione_S.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerotransazione_S.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerotransazione_S.Location = New System.Drawing.Point(239, 295)
        Me.Numerotransazione_S.MaxLength = 0
        Me.Numerotransazione_S.Name = "Numerotransazione_S"
        Me.Numerotransazione_S.ReadOnly = True
        Me.Numerotransazione_S.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerotransazione_S.Size = New System.Drawing.Size(65, 20)
        Me.Numerotransazione_S.TabIndex = 28
        Me.Numerotransazione_S.TabStop = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(447, 282)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(105, 57)
        Me.Command4.TabIndex = 12
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Numerotransazione_C
        '
        Me.Numerotransazione_C.AcceptsReturn = True
        Me.Numerotransazione_C.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Numerotransazione_C.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerotransazione_C.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerotransazione_C.Location = New System.Drawing.Point(239, 317)
        Me.Numerotransazione_C.MaxLength = 0
        Me.Numerotransazione_C.Name = "Numerotransazione_C"
        Me.Numerotransazione_C.ReadOnly = True
        Me.Numerotransazione_C.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerotransazione_C.Size = New System.Drawing.Size(65, 20)
        Me.Numerotransazione_C.TabIndex = 26
        Me.Numerotransazione_C.TabStop = False
        '
        'AmountInEuro
        '
        Me.AmountInEuro.AcceptsReturn = True
        Me.AmountInEuro.BackColor = System.Drawing.Color.White
        Me.AmountInEuro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AmountInEuro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AmountInEuro.Location = New System.Drawing.Point(8, 131)
        Me.AmountInEuro.MaxLength = 0
        Me.AmountInEuro.Name = "AmountInEuro"
        Me.AmountInEuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AmountInEuro.Size = New System.Drawing.Size(97, 20)
        Me.AmountInEuro.TabIndex = 4
        Me.AmountInEuro.Text = "0,00"
        Me.AmountInEuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Iddate
        '
        Me.Iddate.AcceptsReturn = True
        Me.Iddate.BackColor = System.Drawing.SystemColors.Window
        Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Iddate.Location = New System.Drawing.Point(112, 39)
        Me.Iddate.MaxLength = 0
        Me.Iddate.Name = "Iddate"
        Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Iddate.Size = New System.Drawing.Size(73, 20)
        Me.Iddate.TabIndex = 0
        Me.Iddate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Bankcharges
        '
        Me.Bankcharges.AcceptsReturn = True
        Me.Bankcharges.BackColor = System.Drawing.SystemColors.Window
        Me.Bankcharges.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Bankcharges.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Bankcharges.Location = New System.Drawing.Point(8, 167)
        Me.Bankcharges.MaxLength = 0
        Me.Bankcharges.Name = "Bankcharges"
        Me.Bankcharges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bankcharges.Size = New System.Drawing.Size(97, 20)
        Me.Bankcharges.TabIndex = 6
        Me.Bankcharges.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grossbirr
        '
        Me.grossbirr.AcceptsReturn = True
        Me.grossbirr.BackColor = System.Drawing.SystemColors.Window
        Me.grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grossbirr.Location = New System.Drawing.Point(104, 243)
        Me.grossbirr.MaxLength = 0
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grossbirr.Size = New System.Drawing.Size(97, 20)
        Me.grossbirr.TabIndex = 10
        Me.grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(8, 242)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(73, 21)
        Me.DataCombo2.TabIndex = 9
        '
        'DataCombo4
        '
        Me.DataCombo4.FormattingEnabled = True
        Me.DataCombo4.Location = New System.Drawing.Point(112, 202)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.Size = New System.Drawing.Size(441, 21)
        Me.DataCombo4.TabIndex = 8
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Enabled = False
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(327, 282)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(105, 57)
        Me.Command1.TabIndex = 12
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(408, 88)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.ComboSedeAmm.TabIndex = 3
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(112, 88)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(145, 21)
        Me.ComboSede.TabIndex = 2
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(112, 61)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(441, 21)
        Me.DcProgetto.TabIndex = 1
        '
        'DCBanca1
        '
        Me.DCBanca1.FormattingEnabled = True
        Me.DCBanca1.Location = New System.Drawing.Point(112, 130)
        Me.DCBanca1.Name = "DCBanca1"
        Me.DCBanca1.Size = New System.Drawing.Size(441, 21)
        Me.DCBanca1.TabIndex = 5
        '
        'DcBanca2
        '
        Me.DcBanca2.FormattingEnabled = True
        Me.DcBanca2.Location = New System.Drawing.Point(208, 242)
        Me.DcBanca2.Name = "DcBanca2"
        Me.DcBanca2.Size = New System.Drawing.Size(344, 21)
        Me.DcBanca2.TabIndex = 11
        '
        'DcSpese
        '
        Me.DcSpese.FormattingEnabled = True
        Me.DcSpese.Location = New System.Drawing.Point(112, 166)
        Me.DcSpese.Name = "DcSpese"
        Me.DcSpese.Size = New System.Drawing.Size(441, 21)
        Me.DcSpese.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(8, 186)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 15)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Net Amount €"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(131, 298)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(102, 15)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "Transaction Nr."
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(131, 320)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(102, 15)
        Me.Label26.TabIndex = 27
        Me.Label26.Text = "Transaction Nr."
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(112, 114)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(320, 15)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Account to be debited"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(8, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(98, 15)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Amount in Euro"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(98, 15)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(8, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(98, 15)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Project"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(8, 92)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(98, 15)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(264, 92)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(138, 15)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Field"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(8, 150)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(97, 15)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "Exp. in €"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(104, 225)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(97, 15)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "Gross received"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(8, 225)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(73, 15)
        Me.Label23.TabIndex = 17
        Me.Label23.Text = "Currency"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(112, 150)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(441, 15)
        Me.Label24.TabIndex = 16
        Me.Label24.Text = "Expenditures"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(208, 225)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(329, 15)
        Me.Label25.TabIndex = 15
        Me.Label25.Text = "Account to be credited"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(112, 186)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(65, 15)
        Me.Label27.TabIndex = 14
        Me.Label27.Text = "BADGE"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-201, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(961, 28)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "Purchase of foreign currency"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TransfersAcquistoValuta
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(558, 344)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.NettoCambiato)
        Me.Controls.Add(Me.Numerotransazione_S)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Numerotransazione_C)
        Me.Controls.Add(Me.AmountInEuro)
        Me.Controls.Add(Me.Iddate)
        Me.Controls.Add(Me.Bankcharges)
        Me.Controls.Add(Me.grossbirr)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DataCombo4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.DCBanca1)
        Me.Controls.Add(Me.DcBanca2)
        Me.Controls.Add(Me.DcSpese)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(65, 97)
        Me.Name = "TransfersAcquistoValuta"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
