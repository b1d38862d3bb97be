<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IncassoDonorPrivato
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
	Public WithEvents V_sede As System.Windows.Forms.TextBox
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Description As System.Windows.Forms.TextBox
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents Iddate As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem2 As System.Windows.Forms.ComboBox
	Public WithEvents DcBitem1 As System.Windows.Forms.ComboBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
	Public WithEvents NetTransferred As System.Windows.Forms.TextBox
	Public WithEvents grossbirr As System.Windows.Forms.TextBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IncassoDonorPrivato))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.V_sede = New System.Windows.Forms.TextBox()
		Me.v_progetto = New System.Windows.Forms.TextBox()
		Me.v_Valuta = New System.Windows.Forms.TextBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Description = New System.Windows.Forms.TextBox()
		Me.Ref_Nr = New System.Windows.Forms.TextBox()
		Me.Iddate = New System.Windows.Forms.TextBox()
		Me.DataCombo2 = New System.Windows.Forms.ComboBox()
		Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
		Me.ComboSede = New System.Windows.Forms.ComboBox()
		Me.DcProgetto = New System.Windows.Forms.ComboBox()
		Me.DCBItem2 = New System.Windows.Forms.ComboBox()
		Me.DcBitem1 = New System.Windows.Forms.ComboBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.Label22 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.ExchangeRate = New System.Windows.Forms.TextBox()
		Me.NetTransferred = New System.Windows.Forms.TextBox()
		Me.grossbirr = New System.Windows.Forms.TextBox()
		Me.DataCombo3 = New System.Windows.Forms.ComboBox()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame2.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.SuspendLayout()
		'
		'V_sede
		'
		Me.V_sede.AcceptsReturn = True
		Me.V_sede.BackColor = System.Drawing.Color.Red
		Me.V_sede.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.V_sede.Enabled = False
		Me.V_sede.ForeColor = System.Drawing.SystemColors.WindowText
		Me.V_sede.Location = New System.Drawing.Point(0, 0)
		Me.V_sede.Margin = New System.Windows.Forms.Padding(4)
		Me.V_sede.MaxLength = 0
		Me.V_sede.Name = "V_sede"
		Me.V_sede.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.V_sede.Size = New System.Drawing.Size(96, 20)
		Me.V_sede.TabIndex = 23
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
		Me.v_progetto.Margin = New System.Windows.Forms.Padding(4)
		Me.v_progetto.MaxLength = 0
		Me.v_progetto.Name = "v_progetto"
		Me.v_progetto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.v_progetto.Size = New System.Drawing.Size(96, 20)
		Me.v_progetto.TabIndex = 15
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
		Me.v_Valuta.Margin = New System.Windows.Forms.Padding(4)
		Me.v_Valuta.MaxLength = 0
		Me.v_Valuta.Name = "v_Valuta"
		Me.v_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.v_Valuta.Size = New System.Drawing.Size(96, 20)
		Me.v_Valuta.TabIndex = 13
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
		Me.Command1.Location = New System.Drawing.Point(341, 334)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(172, 70)
		Me.Command1.TabIndex = 11
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Description)
		Me.Frame2.Controls.Add(Me.Ref_Nr)
		Me.Frame2.Controls.Add(Me.Iddate)
		Me.Frame2.Controls.Add(Me.DataCombo2)
		Me.Frame2.Controls.Add(Me.ComboSedeAmm)
		Me.Frame2.Controls.Add(Me.ComboSede)
		Me.Frame2.Controls.Add(Me.DcProgetto)
		Me.Frame2.Controls.Add(Me.DCBItem2)
		Me.Frame2.Controls.Add(Me.DcBitem1)
		Me.Frame2.Controls.Add(Me.Label4)
		Me.Frame2.Controls.Add(Me.Label12)
		Me.Frame2.Controls.Add(Me.Label3)
		Me.Frame2.Controls.Add(Me.Label13)
		Me.Frame2.Controls.Add(Me.Label5)
		Me.Frame2.Controls.Add(Me.Label24)
		Me.Frame2.Controls.Add(Me.Label22)
		Me.Frame2.Controls.Add(Me.Label2)
		Me.Frame2.Controls.Add(Me.Label1)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(3, 39)
		Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(695, 197)
		Me.Frame2.TabIndex = 17
		Me.Frame2.TabStop = False
		'
		'Description
		'
		Me.Description.AcceptsReturn = True
		Me.Description.BackColor = System.Drawing.SystemColors.Window
		Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Description.Location = New System.Drawing.Point(160, 162)
		Me.Description.Margin = New System.Windows.Forms.Padding(4)
		Me.Description.MaxLength = 0
		Me.Description.Name = "Description"
		Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Description.Size = New System.Drawing.Size(416, 20)
		Me.Description.TabIndex = 8
		'
		'Ref_Nr
		'
		Me.Ref_Nr.AcceptsReturn = True
		Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
		Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Ref_Nr.Location = New System.Drawing.Point(352, 20)
		Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
		Me.Ref_Nr.MaxLength = 0
		Me.Ref_Nr.Name = "Ref_Nr"
		Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ref_Nr.Size = New System.Drawing.Size(245, 20)
		Me.Ref_Nr.TabIndex = 1
		Me.Ref_Nr.TabStop = False
		'
		'Iddate
		'
		Me.Iddate.AcceptsReturn = True
		Me.Iddate.BackColor = System.Drawing.SystemColors.Window
		Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iddate.Location = New System.Drawing.Point(160, 20)
		Me.Iddate.Margin = New System.Windows.Forms.Padding(4)
		Me.Iddate.MaxLength = 0
		Me.Iddate.Name = "Iddate"
		Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iddate.Size = New System.Drawing.Size(107, 20)
		Me.Iddate.TabIndex = 0
		'
		'DataCombo2
		'
		Me.DataCombo2.FormattingEnabled = True
		Me.DataCombo2.Location = New System.Drawing.Point(160, 90)
		Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo2.Name = "DataCombo2"
		Me.DataCombo2.Size = New System.Drawing.Size(313, 21)
		Me.DataCombo2.TabIndex = 5
		'
		'ComboSedeAmm
		'
		Me.ComboSedeAmm.FormattingEnabled = True
		Me.ComboSedeAmm.Location = New System.Drawing.Point(468, 66)
		Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboSedeAmm.Name = "ComboSedeAmm"
		Me.ComboSedeAmm.Size = New System.Drawing.Size(129, 21)
		Me.ComboSedeAmm.TabIndex = 4
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(160, 66)
		Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(129, 21)
		Me.ComboSede.TabIndex = 3
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(160, 42)
		Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(393, 21)
		Me.DcProgetto.TabIndex = 2
		'
		'DCBItem2
		'
		Me.DCBItem2.FormattingEnabled = True
		Me.DCBItem2.Location = New System.Drawing.Point(160, 138)
		Me.DCBItem2.Margin = New System.Windows.Forms.Padding(4)
		Me.DCBItem2.Name = "DCBItem2"
		Me.DCBItem2.Size = New System.Drawing.Size(313, 21)
		Me.DCBItem2.TabIndex = 7
		'
		'DcBitem1
		'
		Me.DcBitem1.FormattingEnabled = True
		Me.DcBitem1.Location = New System.Drawing.Point(160, 114)
		Me.DcBitem1.Margin = New System.Windows.Forms.Padding(4)
		Me.DcBitem1.Name = "DcBitem1"
		Me.DcBitem1.Size = New System.Drawing.Size(313, 21)
		Me.DcBitem1.TabIndex = 6
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(11, 161)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(140, 24)
		Me.Label4.TabIndex = 29
		Me.Label4.Text = "Description"
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(277, 21)
		Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(97, 24)
		Me.Label12.TabIndex = 28
		Me.Label12.Text = "Ref nr"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(11, 114)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(140, 24)
		Me.Label3.TabIndex = 27
		Me.Label3.Text = "Revenue account"
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(11, 138)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(140, 24)
		Me.Label13.TabIndex = 26
		Me.Label13.Text = "Cash account"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(11, 90)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(161, 24)
		Me.Label5.TabIndex = 25
		Me.Label5.Text = "Donor"
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label24.Location = New System.Drawing.Point(297, 66)
		Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(161, 24)
		Me.Label24.TabIndex = 24
		Me.Label24.Text = "Field"
		Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label22.Location = New System.Drawing.Point(11, 66)
		Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(151, 24)
		Me.Label22.TabIndex = 20
		Me.Label22.Text = "Branch"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(11, 42)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(151, 24)
		Me.Label2.TabIndex = 19
		Me.Label2.Text = "Project"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 21)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(65, 24)
		Me.Label1.TabIndex = 18
		Me.Label1.Text = "Date"
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.ExchangeRate)
		Me.Frame4.Controls.Add(Me.NetTransferred)
		Me.Frame4.Controls.Add(Me.grossbirr)
		Me.Frame4.Controls.Add(Me.DataCombo3)
		Me.Frame4.Controls.Add(Me.Label19)
		Me.Frame4.Controls.Add(Me.Label7)
		Me.Frame4.Controls.Add(Me.Label8)
		Me.Frame4.Controls.Add(Me.Label18)
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(3, 236)
		Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(695, 90)
		Me.Frame4.TabIndex = 16
		Me.Frame4.TabStop = False
		'
		'ExchangeRate
		'
		Me.ExchangeRate.AcceptsReturn = True
		Me.ExchangeRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ExchangeRate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ExchangeRate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ExchangeRate.Location = New System.Drawing.Point(556, 51)
		Me.ExchangeRate.Margin = New System.Windows.Forms.Padding(4)
		Me.ExchangeRate.MaxLength = 0
		Me.ExchangeRate.Name = "ExchangeRate"
		Me.ExchangeRate.ReadOnly = True
		Me.ExchangeRate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExchangeRate.Size = New System.Drawing.Size(116, 20)
		Me.ExchangeRate.TabIndex = 32
		Me.ExchangeRate.TabStop = False
		Me.ExchangeRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'NetTransferred
		'
		Me.NetTransferred.AcceptsReturn = True
		Me.NetTransferred.BackColor = System.Drawing.SystemColors.Window
		Me.NetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NetTransferred.Location = New System.Drawing.Point(288, 51)
		Me.NetTransferred.Margin = New System.Windows.Forms.Padding(4)
		Me.NetTransferred.MaxLength = 0
		Me.NetTransferred.Name = "NetTransferred"
		Me.NetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NetTransferred.Size = New System.Drawing.Size(128, 20)
		Me.NetTransferred.TabIndex = 30
		Me.NetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'grossbirr
		'
		Me.grossbirr.AcceptsReturn = True
		Me.grossbirr.BackColor = System.Drawing.SystemColors.Window
		Me.grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.grossbirr.Location = New System.Drawing.Point(288, 30)
		Me.grossbirr.Margin = New System.Windows.Forms.Padding(4)
		Me.grossbirr.MaxLength = 0
		Me.grossbirr.Name = "grossbirr"
		Me.grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grossbirr.Size = New System.Drawing.Size(128, 20)
		Me.grossbirr.TabIndex = 10
		Me.grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataCombo3
		'
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(70, 30)
		Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(81, 21)
		Me.DataCombo3.TabIndex = 9
		'
		'Label19
		'
		Me.Label19.BackColor = System.Drawing.SystemColors.Control
		Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label19.Location = New System.Drawing.Point(427, 54)
		Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label19.Name = "Label19"
		Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label19.Size = New System.Drawing.Size(129, 15)
		Me.Label19.TabIndex = 33
		Me.Label19.Text = "Rate computed"
		Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(171, 54)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(97, 15)
		Me.Label7.TabIndex = 31
		Me.Label7.Text = "Euro Received"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(171, 33)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(109, 15)
		Me.Label8.TabIndex = 22
		Me.Label8.Text = "Net received"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label18
		'
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label18.Location = New System.Drawing.Point(11, 33)
		Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(65, 15)
		Me.Label18.TabIndex = 21
		Me.Label18.Text = "Currency"
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(525, 334)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(172, 70)
		Me.Command4.TabIndex = 14
		Me.Command4.TabStop = False
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-299, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1303, 31)
		Me.Label21.TabIndex = 12
		Me.Label21.Text = "Cashed Private Donor"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'IncassoDonorPrivato
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(704, 416)
		Me.Controls.Add(Me.V_sede)
		Me.Controls.Add(Me.v_progetto)
		Me.Controls.Add(Me.v_Valuta)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(104, 80)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "IncassoDonorPrivato"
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
End Class
