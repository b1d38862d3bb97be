<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Banche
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
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Abi As System.Windows.Forms.TextBox
	Public WithEvents Cab As System.Windows.Forms.TextBox
	Public WithEvents Cin As System.Windows.Forms.TextBox
	Public WithEvents Ccorrente As System.Windows.Forms.TextBox
	Public WithEvents Iban As System.Windows.Forms.TextBox
	Public WithEvents Swift As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
	Public WithEvents lblLabels0 As System.Windows.Forms.Label
	Public WithEvents lblLabels1 As System.Windows.Forms.Label
	Public WithEvents lblLabels2 As System.Windows.Forms.Label
	Public WithEvents lblLabels3 As System.Windows.Forms.Label
	Public WithEvents lblLabels4 As System.Windows.Forms.Label
	Public WithEvents lblLabels7 As System.Windows.Forms.Label
	Public WithEvents lblLabels8 As System.Windows.Forms.Label
	Public WithEvents lblLabels5 As System.Windows.Forms.Label
	Public WithEvents lblLabels6 As System.Windows.Forms.Label
	Public WithEvents lblLabels9 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Elenco As New System.Data.DataTable
	Public WithEvents Label25 As System.Windows.Forms.Label
	'Viene richiesto da Progettazione Windows Form.
	'Può essere modificato in Progettazione Windows Form.
	'Non modificarlo nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Banche))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Intestatario = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Banca = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Abi = New System.Windows.Forms.TextBox()
		Me.Cab = New System.Windows.Forms.TextBox()
		Me.Cin = New System.Windows.Forms.TextBox()
		Me.Ccorrente = New System.Windows.Forms.TextBox()
		Me.Iban = New System.Windows.Forms.TextBox()
		Me.Swift = New System.Windows.Forms.TextBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.DataCombo2 = New System.Windows.Forms.ComboBox()
		Me.DataCombo1 = New System.Windows.Forms.ComboBox()
		Me.DataCombo3 = New System.Windows.Forms.ComboBox()
		Me.DataCombo4 = New System.Windows.Forms.ComboBox()
		Me.lblLabels0 = New System.Windows.Forms.Label()
		Me.lblLabels1 = New System.Windows.Forms.Label()
		Me.lblLabels2 = New System.Windows.Forms.Label()
		Me.lblLabels3 = New System.Windows.Forms.Label()
		Me.lblLabels4 = New System.Windows.Forms.Label()
		Me.lblLabels7 = New System.Windows.Forms.Label()
		Me.lblLabels8 = New System.Windows.Forms.Label()
		Me.lblLabels5 = New System.Windows.Forms.Label()
		Me.lblLabels6 = New System.Windows.Forms.Label()
		Me.lblLabels9 = New System.Windows.Forms.Label()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.CheckBox1 = New System.Windows.Forms.CheckBox()
		Me.Frame1.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(925, 65)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(89, 55)
		Me.Command3.TabIndex = 24
		Me.Command3.TabStop = False
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command3, "Elimina")
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.CheckBox1)
		Me.Frame1.Controls.Add(Me.Intestatario)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Banca)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.Command3)
		Me.Frame1.Controls.Add(Me.Abi)
		Me.Frame1.Controls.Add(Me.Cab)
		Me.Frame1.Controls.Add(Me.Cin)
		Me.Frame1.Controls.Add(Me.Ccorrente)
		Me.Frame1.Controls.Add(Me.Iban)
		Me.Frame1.Controls.Add(Me.Swift)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.Command2)
		Me.Frame1.Controls.Add(Me.DataCombo2)
		Me.Frame1.Controls.Add(Me.DataCombo1)
		Me.Frame1.Controls.Add(Me.DataCombo3)
		Me.Frame1.Controls.Add(Me.DataCombo4)
		Me.Frame1.Controls.Add(Me.lblLabels0)
		Me.Frame1.Controls.Add(Me.lblLabels1)
		Me.Frame1.Controls.Add(Me.lblLabels2)
		Me.Frame1.Controls.Add(Me.lblLabels3)
		Me.Frame1.Controls.Add(Me.lblLabels4)
		Me.Frame1.Controls.Add(Me.lblLabels7)
		Me.Frame1.Controls.Add(Me.lblLabels8)
		Me.Frame1.Controls.Add(Me.lblLabels5)
		Me.Frame1.Controls.Add(Me.lblLabels6)
		Me.Frame1.Controls.Add(Me.lblLabels9)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(3, 31)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(1217, 129)
		Me.Frame1.TabIndex = 12
		Me.Frame1.TabStop = False
		'
		'Intestatario
		'
		Me.Intestatario.AcceptsReturn = True
		Me.Intestatario.BackColor = System.Drawing.SystemColors.Window
		Me.Intestatario.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Intestatario.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Intestatario.Location = New System.Drawing.Point(500, 65)
		Me.Intestatario.Margin = New System.Windows.Forms.Padding(4)
		Me.Intestatario.MaxLength = 15
		Me.Intestatario.Name = "Intestatario"
		Me.Intestatario.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Intestatario.Size = New System.Drawing.Size(417, 20)
		Me.Intestatario.TabIndex = 27
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(406, 69)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(65, 15)
		Me.Label2.TabIndex = 28
		Me.Label2.Text = "Nominee"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Banca
		'
		Me.Banca.AcceptsReturn = True
		Me.Banca.BackColor = System.Drawing.SystemColors.Window
		Me.Banca.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Banca.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Banca.Location = New System.Drawing.Point(592, 16)
		Me.Banca.Margin = New System.Windows.Forms.Padding(4)
		Me.Banca.MaxLength = 12
		Me.Banca.Name = "Banca"
		Me.Banca.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Banca.Size = New System.Drawing.Size(512, 20)
		Me.Banca.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(505, 19)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(87, 15)
		Me.Label1.TabIndex = 26
		Me.Label1.Text = "Bank"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Abi
		'
		Me.Abi.AcceptsReturn = True
		Me.Abi.BackColor = System.Drawing.SystemColors.Window
		Me.Abi.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Abi.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Abi.Location = New System.Drawing.Point(410, 41)
		Me.Abi.Margin = New System.Windows.Forms.Padding(4)
		Me.Abi.MaxLength = 5
		Me.Abi.Name = "Abi"
		Me.Abi.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Abi.Size = New System.Drawing.Size(43, 20)
		Me.Abi.TabIndex = 2
		'
		'Cab
		'
		Me.Cab.AcceptsReturn = True
		Me.Cab.BackColor = System.Drawing.SystemColors.Window
		Me.Cab.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Cab.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Cab.Location = New System.Drawing.Point(500, 41)
		Me.Cab.Margin = New System.Windows.Forms.Padding(4)
		Me.Cab.MaxLength = 5
		Me.Cab.Name = "Cab"
		Me.Cab.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cab.Size = New System.Drawing.Size(43, 20)
		Me.Cab.TabIndex = 3
		'
		'Cin
		'
		Me.Cin.AcceptsReturn = True
		Me.Cin.BackColor = System.Drawing.SystemColors.Window
		Me.Cin.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Cin.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Cin.Location = New System.Drawing.Point(590, 41)
		Me.Cin.Margin = New System.Windows.Forms.Padding(4)
		Me.Cin.MaxLength = 3
		Me.Cin.Name = "Cin"
		Me.Cin.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cin.Size = New System.Drawing.Size(33, 20)
		Me.Cin.TabIndex = 3
		'
		'Ccorrente
		'
		Me.Ccorrente.AcceptsReturn = True
		Me.Ccorrente.BackColor = System.Drawing.SystemColors.Window
		Me.Ccorrente.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Ccorrente.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Ccorrente.Location = New System.Drawing.Point(749, 41)
		Me.Ccorrente.Margin = New System.Windows.Forms.Padding(4)
		Me.Ccorrente.MaxLength = 12
		Me.Ccorrente.Name = "Ccorrente"
		Me.Ccorrente.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Ccorrente.Size = New System.Drawing.Size(171, 20)
		Me.Ccorrente.TabIndex = 5
		'
		'Iban
		'
		Me.Iban.AcceptsReturn = True
		Me.Iban.BackColor = System.Drawing.SystemColors.Window
		Me.Iban.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iban.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iban.Location = New System.Drawing.Point(104, 41)
		Me.Iban.Margin = New System.Windows.Forms.Padding(4)
		Me.Iban.MaxLength = 34
		Me.Iban.Name = "Iban"
		Me.Iban.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iban.Size = New System.Drawing.Size(256, 20)
		Me.Iban.TabIndex = 6
		'
		'Swift
		'
		Me.Swift.AcceptsReturn = True
		Me.Swift.BackColor = System.Drawing.SystemColors.Window
		Me.Swift.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Swift.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Swift.Location = New System.Drawing.Point(104, 65)
		Me.Swift.Margin = New System.Windows.Forms.Padding(4)
		Me.Swift.MaxLength = 15
		Me.Swift.Name = "Swift"
		Me.Swift.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Swift.Size = New System.Drawing.Size(256, 20)
		Me.Swift.TabIndex = 7
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(1112, 65)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(89, 55)
		Me.Command1.TabIndex = 14
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(1015, 65)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(89, 55)
		Me.Command2.TabIndex = 13
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'DataCombo2
		'
		Me.DataCombo2.FormattingEnabled = True
		Me.DataCombo2.Location = New System.Drawing.Point(104, 89)
		Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo2.Name = "DataCombo2"
		Me.DataCombo2.Size = New System.Drawing.Size(249, 21)
		Me.DataCombo2.TabIndex = 8
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(104, 16)
		Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(401, 21)
		Me.DataCombo1.TabIndex = 0
		'
		'DataCombo3
		'
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(452, 91)
		Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(184, 21)
		Me.DataCombo3.TabIndex = 9
		'
		'DataCombo4
		'
		Me.DataCombo4.FormattingEnabled = True
		Me.DataCombo4.Location = New System.Drawing.Point(713, 91)
		Me.DataCombo4.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo4.Name = "DataCombo4"
		Me.DataCombo4.Size = New System.Drawing.Size(73, 21)
		Me.DataCombo4.TabIndex = 10
		'
		'lblLabels0
		'
		Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels0.Location = New System.Drawing.Point(10, 19)
		Me.lblLabels0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels0.Name = "lblLabels0"
		Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels0.Size = New System.Drawing.Size(87, 15)
		Me.lblLabels0.TabIndex = 23
		Me.lblLabels0.Text = "Account"
		Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLabels1
		'
		Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels1.Location = New System.Drawing.Point(370, 44)
		Me.lblLabels1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels1.Name = "lblLabels1"
		Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels1.Size = New System.Drawing.Size(33, 15)
		Me.lblLabels1.TabIndex = 22
		Me.lblLabels1.Text = "Bank Code"
		Me.lblLabels1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels2
		'
		Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels2.Location = New System.Drawing.Point(460, 44)
		Me.lblLabels2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels2.Name = "lblLabels2"
		Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels2.Size = New System.Drawing.Size(33, 15)
		Me.lblLabels2.TabIndex = 21
		Me.lblLabels2.Text = "Cab"
		Me.lblLabels2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels3
		'
		Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels3.Location = New System.Drawing.Point(550, 44)
		Me.lblLabels3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels3.Name = "lblLabels3"
		Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels3.Size = New System.Drawing.Size(33, 15)
		Me.lblLabels3.TabIndex = 20
		Me.lblLabels3.Text = "CIN"
		Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels4
		'
		Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels4.Location = New System.Drawing.Point(630, 44)
		Me.lblLabels4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels4.Name = "lblLabels4"
		Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels4.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels4.TabIndex = 4
		Me.lblLabels4.Text = "Account Nr."
		Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels7
		'
		Me.lblLabels7.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels7.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels7.Location = New System.Drawing.Point(10, 94)
		Me.lblLabels7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels7.Name = "lblLabels7"
		Me.lblLabels7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels7.Size = New System.Drawing.Size(87, 15)
		Me.lblLabels7.TabIndex = 18
		Me.lblLabels7.Text = "Project :"
		Me.lblLabels7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLabels8
		'
		Me.lblLabels8.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels8.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels8.Location = New System.Drawing.Point(359, 94)
		Me.lblLabels8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels8.Name = "lblLabels8"
		Me.lblLabels8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels8.Size = New System.Drawing.Size(87, 15)
		Me.lblLabels8.TabIndex = 17
		Me.lblLabels8.Text = "Site :"
		Me.lblLabels8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels5
		'
		Me.lblLabels5.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels5.Location = New System.Drawing.Point(10, 44)
		Me.lblLabels5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels5.Name = "lblLabels5"
		Me.lblLabels5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels5.Size = New System.Drawing.Size(87, 15)
		Me.lblLabels5.TabIndex = 16
		Me.lblLabels5.Text = "IBAN"
		Me.lblLabels5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLabels6
		'
		Me.lblLabels6.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels6.Location = New System.Drawing.Point(10, 69)
		Me.lblLabels6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels6.Name = "lblLabels6"
		Me.lblLabels6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels6.Size = New System.Drawing.Size(65, 15)
		Me.lblLabels6.TabIndex = 15
		Me.lblLabels6.Text = "SWIFT"
		Me.lblLabels6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLabels9
		'
		Me.lblLabels9.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels9.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels9.Location = New System.Drawing.Point(642, 94)
		Me.lblLabels9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels9.Name = "lblLabels9"
		Me.lblLabels9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels9.Size = New System.Drawing.Size(65, 15)
		Me.lblLabels9.TabIndex = 9
		Me.lblLabels9.Text = "Currency:"
		Me.lblLabels9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(-1, 0)
		Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(1228, 31)
		Me.Label25.TabIndex = 11
		Me.Label25.Text = "Banks"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGrid1.Location = New System.Drawing.Point(3, 167)
		Me.DataGrid1.Name = "DataGrid1"
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
		Me.DataGrid1.RowTemplate.Height = 19
		Me.DataGrid1.Size = New System.Drawing.Size(1217, 697)
		Me.DataGrid1.TabIndex = 19
		'
		'CheckBox1
		'
		Me.CheckBox1.AutoSize = True
		Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBox1.ForeColor = System.Drawing.Color.Navy
		Me.CheckBox1.Location = New System.Drawing.Point(962, 43)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(91, 17)
		Me.CheckBox1.TabIndex = 29
		Me.CheckBox1.Text = "Advances Account"
		Me.CheckBox1.UseVisualStyleBackColor = False
		'
		'Banche
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1225, 559)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label25)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.Name = "Banche"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Banca As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Intestatario As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
#End Region
End Class
