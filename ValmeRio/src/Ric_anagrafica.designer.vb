<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ric_anagrafica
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
	Public WithEvents Elenco As New DataTable
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Nome As System.Windows.Forms.TextBox
	Public WithEvents PIva As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ric_anagrafica))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ComboLingua = New System.Windows.Forms.ComboBox()
		Me.Elenco = New DataTable()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.CheckFiltered = New System.Windows.Forms.CheckBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Button5 = New System.Windows.Forms.Button()
		Me.CheckDoubled = New System.Windows.Forms.CheckBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.Check2 = New System.Windows.Forms.CheckBox()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Command5 = New System.Windows.Forms.Button()
		Me.Nome = New System.Windows.Forms.TextBox()
		Me.PIva = New System.Windows.Forms.TextBox()
		Me.DataCombo1 = New System.Windows.Forms.ComboBox()
		Me.DataCombo2 = New System.Windows.Forms.ComboBox()
		Me.DataCombo3 = New System.Windows.Forms.ComboBox()
		Me.Label23 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
		Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Frame1.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
		Me.ComboLingua.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(53, 21)
		Me.ComboLingua.TabIndex = 17
		Me.ComboLingua.Text = "IT"
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Button1)
		Me.Frame1.Controls.Add(Me.CheckFiltered)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.Button5)
		Me.Frame1.Controls.Add(Me.CheckDoubled)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.Command6)
		Me.Frame1.Controls.Add(Me.Command8)
		Me.Frame1.Controls.Add(Me.Check2)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.Command2)
		Me.Frame1.Controls.Add(Me.Command3)
		Me.Frame1.Controls.Add(Me.Command4)
		Me.Frame1.Controls.Add(Me.Command5)
		Me.Frame1.Controls.Add(Me.Nome)
		Me.Frame1.Controls.Add(Me.PIva)
		Me.Frame1.Controls.Add(Me.DataCombo1)
		Me.Frame1.Controls.Add(Me.DataCombo2)
		Me.Frame1.Controls.Add(Me.DataCombo3)
		Me.Frame1.Controls.Add(Me.Label23)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(0, 39)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(1445, 91)
		Me.Frame1.TabIndex = 4
		Me.Frame1.TabStop = False
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button1.Location = New System.Drawing.Point(701, 20)
		Me.Button1.Margin = New System.Windows.Forms.Padding(4)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(78, 55)
		Me.Button1.TabIndex = 51
		Me.Button1.Text = "Restore Names"
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button1.UseVisualStyleBackColor = False
		'
		'CheckFiltered
		'
		Me.CheckFiltered.BackColor = System.Drawing.SystemColors.Control
		Me.CheckFiltered.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckFiltered.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckFiltered.Location = New System.Drawing.Point(656, 61)
		Me.CheckFiltered.Margin = New System.Windows.Forms.Padding(4)
		Me.CheckFiltered.Name = "CheckFiltered"
		Me.CheckFiltered.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckFiltered.Size = New System.Drawing.Size(15, 15)
		Me.CheckFiltered.TabIndex = 49
		Me.CheckFiltered.UseVisualStyleBackColor = False
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(590, 61)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(65, 15)
		Me.Label7.TabIndex = 50
		Me.Label7.Text = "Filtered"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Button5
		'
		Me.Button5.BackColor = System.Drawing.SystemColors.Control
		Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
		Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button5.Location = New System.Drawing.Point(953, 20)
		Me.Button5.Margin = New System.Windows.Forms.Padding(4)
		Me.Button5.Name = "Button5"
		Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button5.Size = New System.Drawing.Size(78, 55)
		Me.Button5.TabIndex = 48
		Me.Button5.Text = "Sel. For Import"
		Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button5.UseVisualStyleBackColor = False
		'
		'CheckDoubled
		'
		Me.CheckDoubled.BackColor = System.Drawing.SystemColors.Control
		Me.CheckDoubled.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckDoubled.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckDoubled.Location = New System.Drawing.Point(574, 61)
		Me.CheckDoubled.Margin = New System.Windows.Forms.Padding(4)
		Me.CheckDoubled.Name = "CheckDoubled"
		Me.CheckDoubled.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckDoubled.Size = New System.Drawing.Size(15, 15)
		Me.CheckDoubled.TabIndex = 24
		Me.CheckDoubled.UseVisualStyleBackColor = False
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(508, 61)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(65, 15)
		Me.Label5.TabIndex = 25
		Me.Label5.Text = "Duplicates"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command6.Location = New System.Drawing.Point(1119, 20)
		Me.Command6.Margin = New System.Windows.Forms.Padding(4)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(78, 55)
		Me.Command6.TabIndex = 23
		Me.Command6.Text = "Merge"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command8.Location = New System.Drawing.Point(870, 20)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(78, 55)
		Me.Command8.TabIndex = 22
		Me.Command8.Text = "Datagrid"
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Check2
		'
		Me.Check2.BackColor = System.Drawing.SystemColors.Control
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(492, 61)
		Me.Check2.Margin = New System.Windows.Forms.Padding(4)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(15, 15)
		Me.Check2.TabIndex = 20
		Me.Check2.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(1036, 20)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(78, 55)
		Me.Command1.TabIndex = 16
		Me.Command1.Text = "Edit data"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(1285, 20)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(78, 55)
		Me.Command2.TabIndex = 15
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command3.Location = New System.Drawing.Point(787, 20)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(78, 55)
		Me.Command3.TabIndex = 14
		Me.Command3.Text = "Reset filter"
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(1363, 20)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(78, 55)
		Me.Command4.TabIndex = 13
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command5
		'
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
		Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command5.Location = New System.Drawing.Point(1202, 20)
		Me.Command5.Margin = New System.Windows.Forms.Padding(4)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(78, 55)
		Me.Command5.TabIndex = 12
		Me.Command5.Text = "Birth"
		Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command5.UseVisualStyleBackColor = False
		'
		'Nome
		'
		Me.Nome.AcceptsReturn = True
		Me.Nome.BackColor = System.Drawing.SystemColors.Window
		Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome.Location = New System.Drawing.Point(149, 38)
		Me.Nome.Margin = New System.Windows.Forms.Padding(4)
		Me.Nome.MaxLength = 0
		Me.Nome.Name = "Nome"
		Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome.Size = New System.Drawing.Size(267, 20)
		Me.Nome.TabIndex = 1
		'
		'PIva
		'
		Me.PIva.AcceptsReturn = True
		Me.PIva.BackColor = System.Drawing.SystemColors.Window
		Me.PIva.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.PIva.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PIva.Location = New System.Drawing.Point(149, 58)
		Me.PIva.Margin = New System.Windows.Forms.Padding(4)
		Me.PIva.MaxLength = 0
		Me.PIva.Name = "PIva"
		Me.PIva.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PIva.Size = New System.Drawing.Size(267, 20)
		Me.PIva.TabIndex = 2
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(149, 17)
		Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(267, 21)
		Me.DataCombo1.TabIndex = 0
		'
		'DataCombo2
		'
		Me.DataCombo2.FormattingEnabled = True
		Me.DataCombo2.Location = New System.Drawing.Point(499, 17)
		Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo2.Name = "DataCombo2"
		Me.DataCombo2.Size = New System.Drawing.Size(137, 21)
		Me.DataCombo2.TabIndex = 3
		'
		'DataCombo3
		'
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(499, 38)
		Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(137, 21)
		Me.DataCombo3.TabIndex = 18
		Me.DataCombo3.Visible = False
		'
		'Label23
		'
		Me.Label23.BackColor = System.Drawing.SystemColors.Control
		Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label23.Location = New System.Drawing.Point(426, 61)
		Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label23.Name = "Label23"
		Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label23.Size = New System.Drawing.Size(65, 15)
		Me.Label23.TabIndex = 21
		Me.Label23.Text = "Unlocked"
		Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(426, 41)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(65, 15)
		Me.Label4.TabIndex = 19
		Me.Label4.Text = "Branch"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Label4.Visible = False
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(426, 20)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(65, 15)
		Me.Label6.TabIndex = 11
		Me.Label6.Text = "Country"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 41)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(140, 15)
		Me.Label1.TabIndex = 10
		Me.Label1.Text = "Find String"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(11, 61)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(140, 15)
		Me.Label3.TabIndex = 9
		Me.Label3.Text = "VAT/Tin Number"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(11, 20)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(140, 15)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "Contract Kind"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-91, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1547, 31)
		Me.Label21.TabIndex = 8
		Me.Label21.Text = "Find Deb/Creditor"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
		Me.DataGrid1.Location = New System.Drawing.Point(3, 137)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.RowTemplate.Height = 19
		Me.DataGrid1.Size = New System.Drawing.Size(1442, 697)
		Me.DataGrid1.TabIndex = 18
		'
		'Ric_anagrafica
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1458, 846)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MinimizeBox = False
		Me.Name = "Ric_anagrafica"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents CheckDoubled As CheckBox
	Public WithEvents Label5 As Label
	Public WithEvents Button5 As Button
	Public WithEvents CheckFiltered As CheckBox
	Public WithEvents Label7 As Label
	Public WithEvents Button1 As Button
End Class
