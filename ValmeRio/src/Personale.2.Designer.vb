Partial Class Personale
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Personale))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command3 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Anno1 = New System.Windows.Forms.TextBox
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.Anno = New System.Windows.Forms.TextBox
		Me.Mese0 = New System.Windows.Forms.TextBox
		Me.Mese1 = New System.Windows.Forms.TextBox
		Me.Mese2 = New System.Windows.Forms.TextBox
		Me.Mese3 = New System.Windows.Forms.TextBox
		Me.Mese4 = New System.Windows.Forms.TextBox
		Me.Mese5 = New System.Windows.Forms.TextBox
		Me.Mese6 = New System.Windows.Forms.TextBox
		Me.Mese7 = New System.Windows.Forms.TextBox
		Me.Mese8 = New System.Windows.Forms.TextBox
		Me.Mese9 = New System.Windows.Forms.TextBox
		Me.Mese10 = New System.Windows.Forms.TextBox
		Me.Mese11 = New System.Windows.Forms.TextBox
		Me.Importo = New System.Windows.Forms.TextBox
		Me.Annullamento = New System.Windows.Forms.CheckBox
		Me.DataFine = New System.Windows.Forms.TextBox
		Me.DataStart = New System.Windows.Forms.TextBox
		Me.Diaria = New System.Windows.Forms.TextBox
		Me.salario = New System.Windows.Forms.TextBox
		Me.ImportoNetto = New System.Windows.Forms.TextBox
		Me.DataCombo1 = New System.Windows.Forms.ComboBox
		Me.DataCombo3 = New System.Windows.Forms.ComboBox
		Me.DataCombo2 = New System.Windows.Forms.ComboBox
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.DCValute = New System.Windows.Forms.ComboBox
		Me.lblLabels11 = New System.Windows.Forms.Label
		Me.lblLabels0 = New System.Windows.Forms.Label
		Me.lblLabels5 = New System.Windows.Forms.Label
		Me.lblLabels12 = New System.Windows.Forms.Label
		Me.lblLabels2 = New System.Windows.Forms.Label
		Me.lblLabels8 = New System.Windows.Forms.Label
		Me.lblLabels6 = New System.Windows.Forms.Label
		Me.lblLabels1 = New System.Windows.Forms.Label
		Me.lblLabels10 = New System.Windows.Forms.Label
		Me.lblLabels9 = New System.Windows.Forms.Label
		Me.lblLabels3 = New System.Windows.Forms.Label
		Me.lblLabels7 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.lblLabels4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.ComboSede = New System.Windows.Forms.ComboBox
		Me.DcProgetto = New System.Windows.Forms.ComboBox
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.Frame3.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(1504, 90)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(119, 50)
		Me.Command3.TabIndex = 50
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(1504, 39)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(119, 50)
		Me.Command2.TabIndex = 49
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(1504, 140)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(119, 50)
		Me.Command4.TabIndex = 48
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(1504, 191)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(119, 50)
		Me.Command1.TabIndex = 47
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Anno1
		'
		Me.Anno1.AcceptsReturn = True
		Me.Anno1.BackColor = System.Drawing.Color.Red
		Me.Anno1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Anno1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Anno1.Location = New System.Drawing.Point(1259, 39)
		Me.Anno1.Margin = New System.Windows.Forms.Padding(4)
		Me.Anno1.MaxLength = 0
		Me.Anno1.Name = "Anno1"
		Me.Anno1.ReadOnly = True
		Me.Anno1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Anno1.Size = New System.Drawing.Size(75, 20)
		Me.Anno1.TabIndex = 38
		Me.Anno1.TabStop = False
		Me.Anno1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Anno1.Visible = False
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.Anno)
		Me.Frame3.Controls.Add(Me.Mese0)
		Me.Frame3.Controls.Add(Me.Mese1)
		Me.Frame3.Controls.Add(Me.Mese2)
		Me.Frame3.Controls.Add(Me.Mese3)
		Me.Frame3.Controls.Add(Me.Mese4)
		Me.Frame3.Controls.Add(Me.Mese5)
		Me.Frame3.Controls.Add(Me.Mese6)
		Me.Frame3.Controls.Add(Me.Mese7)
		Me.Frame3.Controls.Add(Me.Mese8)
		Me.Frame3.Controls.Add(Me.Mese9)
		Me.Frame3.Controls.Add(Me.Mese10)
		Me.Frame3.Controls.Add(Me.Mese11)
		Me.Frame3.Controls.Add(Me.Importo)
		Me.Frame3.Controls.Add(Me.Annullamento)
		Me.Frame3.Controls.Add(Me.DataFine)
		Me.Frame3.Controls.Add(Me.DataStart)
		Me.Frame3.Controls.Add(Me.Diaria)
		Me.Frame3.Controls.Add(Me.salario)
		Me.Frame3.Controls.Add(Me.ImportoNetto)
		Me.Frame3.Controls.Add(Me.DataCombo1)
		Me.Frame3.Controls.Add(Me.DataCombo3)
		Me.Frame3.Controls.Add(Me.DataCombo2)
		Me.Frame3.Controls.Add(Me.DCBItem)
		Me.Frame3.Controls.Add(Me.DCValute)
		Me.Frame3.Controls.Add(Me.lblLabels11)
		Me.Frame3.Controls.Add(Me.lblLabels0)
		Me.Frame3.Controls.Add(Me.lblLabels5)
		Me.Frame3.Controls.Add(Me.lblLabels12)
		Me.Frame3.Controls.Add(Me.lblLabels2)
		Me.Frame3.Controls.Add(Me.lblLabels8)
		Me.Frame3.Controls.Add(Me.lblLabels6)
		Me.Frame3.Controls.Add(Me.lblLabels1)
		Me.Frame3.Controls.Add(Me.lblLabels10)
		Me.Frame3.Controls.Add(Me.lblLabels9)
		Me.Frame3.Controls.Add(Me.lblLabels3)
		Me.Frame3.Controls.Add(Me.lblLabels7)
		Me.Frame3.Controls.Add(Me.Label7)
		Me.Frame3.Controls.Add(Me.lblLabels4)
		Me.Frame3.Controls.Add(Me.Label5)
		Me.Frame3.Controls.Add(Me.Label22)
		Me.Frame3.Controls.Add(Me.Label13)
		Me.Frame3.Controls.Add(Me.Label11)
		Me.Frame3.Controls.Add(Me.Label10)
		Me.Frame3.Controls.Add(Me.Label1)
		Me.Frame3.Controls.Add(Me.Label4)
		Me.Frame3.Controls.Add(Me.Label14)
		Me.Frame3.Controls.Add(Me.Label6)
		Me.Frame3.Controls.Add(Me.Label17)
		Me.Frame3.Controls.Add(Me.Label8)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(7, 73)
		Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(1483, 169)
		Me.Frame3.TabIndex = 27
		Me.Frame3.TabStop = False
		'
		'Anno
		'
		Me.Anno.AcceptsReturn = True
		Me.Anno.BackColor = System.Drawing.SystemColors.Window
		Me.Anno.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Anno.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Anno.Location = New System.Drawing.Point(107, 16)
		Me.Anno.Margin = New System.Windows.Forms.Padding(4)
		Me.Anno.MaxLength = 0
		Me.Anno.Name = "Anno"
		Me.Anno.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Anno.Size = New System.Drawing.Size(75, 20)
		Me.Anno.TabIndex = 2
		Me.Anno.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese0
		'
		Me.Mese0.AcceptsReturn = True
		Me.Mese0.BackColor = System.Drawing.SystemColors.Window
		Me.Mese0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese0.Location = New System.Drawing.Point(129, 140)
		Me.Mese0.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese0.MaxLength = 0
		Me.Mese0.Name = "Mese0"
		Me.Mese0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese0.Size = New System.Drawing.Size(111, 20)
		Me.Mese0.TabIndex = 14
		Me.Mese0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese1
		'
		Me.Mese1.AcceptsReturn = True
		Me.Mese1.BackColor = System.Drawing.SystemColors.Window
		Me.Mese1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese1.Location = New System.Drawing.Point(241, 140)
		Me.Mese1.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese1.MaxLength = 0
		Me.Mese1.Name = "Mese1"
		Me.Mese1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese1.Size = New System.Drawing.Size(111, 20)
		Me.Mese1.TabIndex = 15
		Me.Mese1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese2
		'
		Me.Mese2.AcceptsReturn = True
		Me.Mese2.BackColor = System.Drawing.SystemColors.Window
		Me.Mese2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese2.Location = New System.Drawing.Point(353, 140)
		Me.Mese2.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese2.MaxLength = 0
		Me.Mese2.Name = "Mese2"
		Me.Mese2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese2.Size = New System.Drawing.Size(111, 20)
		Me.Mese2.TabIndex = 16
		Me.Mese2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese3
		'
		Me.Mese3.AcceptsReturn = True
		Me.Mese3.BackColor = System.Drawing.SystemColors.Window
		Me.Mese3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese3.Location = New System.Drawing.Point(465, 140)
		Me.Mese3.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese3.MaxLength = 0
		Me.Mese3.Name = "Mese3"
		Me.Mese3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese3.Size = New System.Drawing.Size(111, 20)
		Me.Mese3.TabIndex = 17
		Me.Mese3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese4
		'
		Me.Mese4.AcceptsReturn = True
		Me.Mese4.BackColor = System.Drawing.SystemColors.Window
		Me.Mese4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese4.Location = New System.Drawing.Point(577, 140)
		Me.Mese4.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese4.MaxLength = 0
		Me.Mese4.Name = "Mese4"
		Me.Mese4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese4.Size = New System.Drawing.Size(111, 20)
		Me.Mese4.TabIndex = 18
		Me.Mese4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese5
		'
		Me.Mese5.AcceptsReturn = True
		Me.Mese5.BackColor = System.Drawing.SystemColors.Window
		Me.Mese5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese5.Location = New System.Drawing.Point(689, 140)
		Me.Mese5.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese5.MaxLength = 0
		Me.Mese5.Name = "Mese5"
		Me.Mese5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese5.Size = New System.Drawing.Size(111, 20)
		Me.Mese5.TabIndex = 19
		Me.Mese5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese6
		'
		Me.Mese6.AcceptsReturn = True
		Me.Mese6.BackColor = System.Drawing.SystemColors.Window
		Me.Mese6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese6.Location = New System.Drawing.Point(801, 140)
		Me.Mese6.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese6.MaxLength = 0
		Me.Mese6.Name = "Mese6"
		Me.Mese6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese6.Size = New System.Drawing.Size(111, 20)
		Me.Mese6.TabIndex = 20
		Me.Mese6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese7
		'
		Me.Mese7.AcceptsReturn = True
		Me.Mese7.BackColor = System.Drawing.SystemColors.Window
		Me.Mese7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese7.Location = New System.Drawing.Point(913, 140)
		Me.Mese7.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese7.MaxLength = 0
		Me.Mese7.Name = "Mese7"
		Me.Mese7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese7.Size = New System.Drawing.Size(111, 20)
		Me.Mese7.TabIndex = 21
		Me.Mese7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese8
		'
		Me.Mese8.AcceptsReturn = True
		Me.Mese8.BackColor = System.Drawing.SystemColors.Window
		Me.Mese8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese8.Location = New System.Drawing.Point(1025, 140)
		Me.Mese8.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese8.MaxLength = 0
		Me.Mese8.Name = "Mese8"
		Me.Mese8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese8.Size = New System.Drawing.Size(111, 20)
		Me.Mese8.TabIndex = 22
		Me.Mese8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese9
		'
		Me.Mese9.AcceptsReturn = True
		Me.Mese9.BackColor = System.Drawing.SystemColors.Window
		Me.Mese9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese9.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese9.Location = New System.Drawing.Point(1137, 140)
		Me.Mese9.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese9.MaxLength = 0
		Me.Mese9.Name = "Mese9"
		Me.Mese9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese9.Size = New System.Drawing.Size(111, 20)
		Me.Mese9.TabIndex = 23
		Me.Mese9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese10
		'
		Me.Mese10.AcceptsReturn = True
		Me.Mese10.BackColor = System.Drawing.SystemColors.Window
		Me.Mese10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese10.Location = New System.Drawing.Point(1249, 140)
		Me.Mese10.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese10.MaxLength = 0
		Me.Mese10.Name = "Mese10"
		Me.Mese10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese10.Size = New System.Drawing.Size(111, 20)
		Me.Mese10.TabIndex = 24
		Me.Mese10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Mese11
		'
		Me.Mese11.AcceptsReturn = True
		Me.Mese11.BackColor = System.Drawing.SystemColors.Window
		Me.Mese11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Mese11.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mese11.Location = New System.Drawing.Point(1361, 140)
		Me.Mese11.Margin = New System.Windows.Forms.Padding(4)
		Me.Mese11.MaxLength = 0
		Me.Mese11.Name = "Mese11"
		Me.Mese11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mese11.Size = New System.Drawing.Size(111, 20)
		Me.Mese11.TabIndex = 25
		Me.Mese11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Importo
		'
		Me.Importo.AcceptsReturn = True
		Me.Importo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Importo.Location = New System.Drawing.Point(11, 140)
		Me.Importo.Margin = New System.Windows.Forms.Padding(4)
		Me.Importo.MaxLength = 0
		Me.Importo.Name = "Importo"
		Me.Importo.ReadOnly = True
		Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Importo.Size = New System.Drawing.Size(117, 20)
		Me.Importo.TabIndex = 44
		Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Annullamento
		'
		Me.Annullamento.BackColor = System.Drawing.SystemColors.Control
		Me.Annullamento.Cursor = System.Windows.Forms.Cursors.Default
		Me.Annullamento.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Annullamento.Location = New System.Drawing.Point(448, 44)
		Me.Annullamento.Margin = New System.Windows.Forms.Padding(4)
		Me.Annullamento.Name = "Annullamento"
		Me.Annullamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Annullamento.Size = New System.Drawing.Size(15, 15)
		Me.Annullamento.TabIndex = 8
		Me.Annullamento.UseVisualStyleBackColor = False
		'
		'DataFine
		'
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.SystemColors.Window
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(284, 41)
		Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(85, 20)
		Me.DataFine.TabIndex = 7
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'DataStart
		'
		Me.DataStart.AcceptsReturn = True
		Me.DataStart.BackColor = System.Drawing.SystemColors.Window
		Me.DataStart.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataStart.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataStart.Location = New System.Drawing.Point(107, 41)
		Me.DataStart.Margin = New System.Windows.Forms.Padding(4)
		Me.DataStart.MaxLength = 0
		Me.DataStart.Name = "DataStart"
		Me.DataStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataStart.Size = New System.Drawing.Size(85, 20)
		Me.DataStart.TabIndex = 6
		Me.DataStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Diaria
		'
		Me.Diaria.AcceptsReturn = True
		Me.Diaria.BackColor = System.Drawing.SystemColors.Window
		Me.Diaria.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Diaria.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Diaria.Location = New System.Drawing.Point(621, 90)
		Me.Diaria.Margin = New System.Windows.Forms.Padding(4)
		Me.Diaria.MaxLength = 0
		Me.Diaria.Name = "Diaria"
		Me.Diaria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Diaria.Size = New System.Drawing.Size(75, 20)
		Me.Diaria.TabIndex = 12
		Me.Diaria.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'salario
		'
		Me.salario.AcceptsReturn = True
		Me.salario.BackColor = System.Drawing.SystemColors.Window
		Me.salario.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.salario.ForeColor = System.Drawing.SystemColors.WindowText
		Me.salario.Location = New System.Drawing.Point(481, 90)
		Me.salario.Margin = New System.Windows.Forms.Padding(4)
		Me.salario.MaxLength = 0
		Me.salario.Name = "salario"
		Me.salario.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.salario.Size = New System.Drawing.Size(139, 20)
		Me.salario.TabIndex = 11
		Me.salario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'ImportoNetto
		'
		Me.ImportoNetto.AcceptsReturn = True
		Me.ImportoNetto.BackColor = System.Drawing.Color.White
		Me.ImportoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ImportoNetto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ImportoNetto.Location = New System.Drawing.Point(695, 90)
		Me.ImportoNetto.Margin = New System.Windows.Forms.Padding(4)
		Me.ImportoNetto.MaxLength = 0
		Me.ImportoNetto.Name = "ImportoNetto"
		Me.ImportoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImportoNetto.Size = New System.Drawing.Size(139, 20)
		Me.ImportoNetto.TabIndex = 13
		Me.ImportoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(636, 16)
		Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(361, 21)
		Me.DataCombo1.TabIndex = 4
		'
		'DataCombo3
		'
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(284, 16)
		Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(289, 21)
		Me.DataCombo3.TabIndex = 3
		'
		'DataCombo2
		'
		Me.DataCombo2.FormattingEnabled = True
		Me.DataCombo2.Location = New System.Drawing.Point(1103, 16)
		Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo2.Name = "DataCombo2"
		Me.DataCombo2.Size = New System.Drawing.Size(113, 21)
		Me.DataCombo2.TabIndex = 5
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(11, 90)
		Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(377, 21)
		Me.DCBItem.TabIndex = 9
		'
		'DCValute
		'
		Me.DCValute.FormattingEnabled = True
		Me.DCValute.Location = New System.Drawing.Point(396, 90)
		Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
		Me.DCValute.Name = "DCValute"
		Me.DCValute.Size = New System.Drawing.Size(73, 21)
		Me.DCValute.TabIndex = 10
		'
		'lblLabels11
		'
		Me.lblLabels11.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels11.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels11.Location = New System.Drawing.Point(128, 121)
		Me.lblLabels11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels11.Name = "lblLabels11"
		Me.lblLabels11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels11.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels11.TabIndex = 63
		Me.lblLabels11.Text = "Jan"
		Me.lblLabels11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels0
		'
		Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels0.Location = New System.Drawing.Point(240, 121)
		Me.lblLabels0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels0.Name = "lblLabels0"
		Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels0.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels0.TabIndex = 62
		Me.lblLabels0.Text = "Feb"
		Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels5
		'
		Me.lblLabels5.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels5.Location = New System.Drawing.Point(352, 121)
		Me.lblLabels5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels5.Name = "lblLabels5"
		Me.lblLabels5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels5.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels5.TabIndex = 61
		Me.lblLabels5.Text = "Mar"
		Me.lblLabels5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels12
		'
		Me.lblLabels12.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels12.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels12.Location = New System.Drawing.Point(464, 121)
		Me.lblLabels12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels12.Name = "lblLabels12"
		Me.lblLabels12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels12.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels12.TabIndex = 60
		Me.lblLabels12.Text = "Apr"
		Me.lblLabels12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels2
		'
		Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels2.Location = New System.Drawing.Point(576, 121)
		Me.lblLabels2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels2.Name = "lblLabels2"
		Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels2.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels2.TabIndex = 59
		Me.lblLabels2.Text = "May"
		Me.lblLabels2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels8
		'
		Me.lblLabels8.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels8.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels8.Location = New System.Drawing.Point(688, 121)
		Me.lblLabels8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels8.Name = "lblLabels8"
		Me.lblLabels8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels8.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels8.TabIndex = 58
		Me.lblLabels8.Text = "Jun"
		Me.lblLabels8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels6
		'
		Me.lblLabels6.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels6.Location = New System.Drawing.Point(800, 121)
		Me.lblLabels6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels6.Name = "lblLabels6"
		Me.lblLabels6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels6.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels6.TabIndex = 57
		Me.lblLabels6.Text = "Jul"
		Me.lblLabels6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels1
		'
		Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels1.Location = New System.Drawing.Point(912, 121)
		Me.lblLabels1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels1.Name = "lblLabels1"
		Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels1.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels1.TabIndex = 56
		Me.lblLabels1.Text = "Aug"
		Me.lblLabels1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels10
		'
		Me.lblLabels10.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels10.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels10.Location = New System.Drawing.Point(1024, 121)
		Me.lblLabels10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels10.Name = "lblLabels10"
		Me.lblLabels10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels10.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels10.TabIndex = 55
		Me.lblLabels10.Text = "Sep"
		Me.lblLabels10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels9
		'
		Me.lblLabels9.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels9.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels9.Location = New System.Drawing.Point(1136, 121)
		Me.lblLabels9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels9.Name = "lblLabels9"
		Me.lblLabels9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels9.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels9.TabIndex = 54
		Me.lblLabels9.Text = "Oct"
		Me.lblLabels9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels3
		'
		Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels3.Location = New System.Drawing.Point(1248, 121)
		Me.lblLabels3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels3.Name = "lblLabels3"
		Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels3.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels3.TabIndex = 53
		Me.lblLabels3.Text = "Nov"
		Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'lblLabels7
		'
		Me.lblLabels7.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels7.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels7.Location = New System.Drawing.Point(1360, 121)
		Me.lblLabels7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels7.Name = "lblLabels7"
		Me.lblLabels7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels7.Size = New System.Drawing.Size(112, 15)
		Me.lblLabels7.TabIndex = 52
		Me.lblLabels7.Text = "Dec"
		Me.lblLabels7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(11, 19)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(76, 15)
		Me.Label7.TabIndex = 46
		Me.Label7.Text = "Year"
		'
		'lblLabels4
		'
		Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels4.Location = New System.Drawing.Point(11, 121)
		Me.lblLabels4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblLabels4.Name = "lblLabels4"
		Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels4.Size = New System.Drawing.Size(119, 15)
		Me.lblLabels4.TabIndex = 45
		Me.lblLabels4.Text = "Total"
		Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(1005, 19)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(55, 15)
		Me.Label5.TabIndex = 42
		Me.Label5.Text = "Kind"
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label22.Location = New System.Drawing.Point(380, 44)
		Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(65, 15)
		Me.Label22.TabIndex = 40
		Me.Label22.Text = "Closed"
		Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(11, 69)
		Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(97, 15)
		Me.Label13.TabIndex = 37
		Me.Label13.Text = "Budget Item"
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(197, 44)
		Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(87, 15)
		Me.Label11.TabIndex = 35
		Me.Label11.Text = "End date"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(11, 44)
		Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(87, 15)
		Me.Label10.TabIndex = 34
		Me.Label10.Text = "Start Date"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(203, 19)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(65, 15)
		Me.Label1.TabIndex = 33
		Me.Label1.Text = "Name"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(581, 19)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(65, 15)
		Me.Label4.TabIndex = 32
		Me.Label4.Text = "Position"
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label14.Location = New System.Drawing.Point(618, 73)
		Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(76, 15)
		Me.Label14.TabIndex = 31
		Me.Label14.Text = "Per Diem"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(478, 73)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(140, 15)
		Me.Label6.TabIndex = 30
		Me.Label6.Text = "Monthly Amount"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label17.Location = New System.Drawing.Point(695, 73)
		Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label17.Name = "Label17"
		Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label17.Size = New System.Drawing.Size(140, 15)
		Me.Label17.TabIndex = 29
		Me.Label17.Text = "Total"
		Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(393, 73)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(76, 15)
		Me.Label8.TabIndex = 28
		Me.Label8.Text = "Currency"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(498, 39)
		Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(129, 21)
		Me.ComboSede.TabIndex = 1
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(114, 39)
		Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(297, 21)
		Me.DcProgetto.TabIndex = 0
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(11, 246)
		Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
		Me.DataGrid1.RowHeadersWidth = 20
		Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowTemplate.Height = 18
		Me.DataGrid1.RowTemplate.ReadOnly = True
		Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid1.ShowCellErrors = False
		Me.DataGrid1.ShowEditingIcon = False
		Me.DataGrid1.ShowRowErrors = False
		Me.DataGrid1.Size = New System.Drawing.Size(1612, 631)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 43
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(419, 42)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(87, 15)
		Me.Label3.TabIndex = 41
		Me.Label3.Text = "Branch"
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(1191, 42)
		Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(55, 15)
		Me.Label12.TabIndex = 39
		Me.Label12.Text = "Year"
		Me.Label12.Visible = False
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(7, 42)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(76, 15)
		Me.Label2.TabIndex = 36
		Me.Label2.Text = "Project"
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(-52, 0)
		Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(1771, 31)
		Me.Label25.TabIndex = 26
		Me.Label25.Text = "Staff"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Personale
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1632, 878)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Anno1)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.ComboSede)
		Me.Controls.Add(Me.DcProgetto)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label25)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.Name = "Personale"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

		Globali.InitializeDataGridView(Me.DataGrid1)
		Me.PerformLayout()

	End Sub

#End Region
End Class
