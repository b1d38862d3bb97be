<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChiusuraPatrimonialiSedeAuto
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
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents DataReg As System.Windows.Forms.TextBox
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents SaldoOng As System.Windows.Forms.TextBox
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents saldoProgetti As System.Windows.Forms.TextBox
	Public WithEvents Nr_Record As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraPatrimonialiSedeAuto))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.Check2 = New System.Windows.Forms.CheckBox()
Me.Command9 = New System.Windows.Forms.Button()
Me.Command4 = New System.Windows.Forms.Button()
Me.Command3 = New System.Windows.Forms.Button()
Me.Command8 = New System.Windows.Forms.Button()
Me.ComboLingua = New System.Windows.Forms.ComboBox()
Me.Data = New System.Windows.Forms.TextBox()
Me.DataReg = New System.Windows.Forms.TextBox()
Me.Descrizione = New System.Windows.Forms.TextBox()
Me.SaldoOng = New System.Windows.Forms.TextBox()
Me.Check1 = New System.Windows.Forms.CheckBox()
Me.saldoProgetti = New System.Windows.Forms.TextBox()
Me.Nr_Record = New System.Windows.Forms.TextBox()
Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
Me.righe = New System.Data.DataTable()
Me.DcSedi = New System.Windows.Forms.ComboBox()
Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
Me.DataGrid1 = New System.Windows.Forms.DataGridView()
Me.Label8 = New System.Windows.Forms.Label()
Me.Label6 = New System.Windows.Forms.Label()
Me.Label5 = New System.Windows.Forms.Label()
Me.Label9 = New System.Windows.Forms.Label()
Me.Label7 = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.Label2 = New System.Windows.Forms.Label()
Me.Label3 = New System.Windows.Forms.Label()
Me.Label4 = New System.Windows.Forms.Label()
Me.Label18 = New System.Windows.Forms.Label()
Me.Label21 = New System.Windows.Forms.Label()
CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'Check2
'
Me.Check2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Check2.Checked = True
Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Check2.Location = New System.Drawing.Point(202, 81)
Me.Check2.Name = "Check2"
Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Check2.Size = New System.Drawing.Size(17, 17)
Me.Check2.TabIndex = 24
Me.Check2.UseVisualStyleBackColor = False
'
'Command9
'
Me.Command9.BackColor = System.Drawing.SystemColors.Control
Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
Me.Command9.Location = New System.Drawing.Point(840, 48)
Me.Command9.Name = "Command9"
Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command9.Size = New System.Drawing.Size(97, 49)
Me.Command9.TabIndex = 23
Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command9.UseVisualStyleBackColor = False
'
'Command4
'
Me.Command4.BackColor = System.Drawing.SystemColors.Control
Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
Me.Command4.Location = New System.Drawing.Point(1131, 48)
Me.Command4.Name = "Command4"
Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command4.Size = New System.Drawing.Size(97, 49)
Me.Command4.TabIndex = 22
Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command4.UseVisualStyleBackColor = False
'
'Command3
'
Me.Command3.BackColor = System.Drawing.SystemColors.Control
Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
Me.Command3.Location = New System.Drawing.Point(937, 48)
Me.Command3.Name = "Command3"
Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command3.Size = New System.Drawing.Size(97, 49)
Me.Command3.TabIndex = 21
Me.Command3.TabStop = False
Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command3.UseVisualStyleBackColor = False
'
'Command8
'
Me.Command8.BackColor = System.Drawing.SystemColors.Control
Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
Me.Command8.Location = New System.Drawing.Point(1034, 48)
Me.Command8.Name = "Command8"
Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command8.Size = New System.Drawing.Size(97, 49)
Me.Command8.TabIndex = 20
Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command8.UseVisualStyleBackColor = False
'
'ComboLingua
'
Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
Me.ComboLingua.Location = New System.Drawing.Point(0, 0)
Me.ComboLingua.Name = "ComboLingua"
Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
Me.ComboLingua.TabIndex = 18
Me.ComboLingua.Text = "IT"
'
'Data
'
Me.Data.AcceptsReturn = True
Me.Data.BackColor = System.Drawing.SystemColors.Window
Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
Me.Data.Location = New System.Drawing.Point(80, 31)
Me.Data.MaxLength = 0
Me.Data.Name = "Data"
Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Data.Size = New System.Drawing.Size(75, 20)
Me.Data.TabIndex = 7
Me.Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'DataReg
'
Me.DataReg.AcceptsReturn = True
Me.DataReg.BackColor = System.Drawing.SystemColors.Window
Me.DataReg.Cursor = System.Windows.Forms.Cursors.IBeam
Me.DataReg.ForeColor = System.Drawing.SystemColors.WindowText
Me.DataReg.Location = New System.Drawing.Point(294, 31)
Me.DataReg.MaxLength = 0
Me.DataReg.Name = "DataReg"
Me.DataReg.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.DataReg.Size = New System.Drawing.Size(75, 20)
Me.DataReg.TabIndex = 6
Me.DataReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
'
'Descrizione
'
Me.Descrizione.AcceptsReturn = True
Me.Descrizione.BackColor = System.Drawing.Color.White
Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
Me.Descrizione.Location = New System.Drawing.Point(99, 56)
Me.Descrizione.MaxLength = 60
Me.Descrizione.Name = "Descrizione"
Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Descrizione.Size = New System.Drawing.Size(365, 20)
Me.Descrizione.TabIndex = 5
Me.Descrizione.TabStop = False
Me.Descrizione.Text = "Diversion Closing Field"
'
'SaldoOng
'
Me.SaldoOng.AcceptsReturn = True
Me.SaldoOng.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.SaldoOng.Cursor = System.Windows.Forms.Cursors.IBeam
Me.SaldoOng.ForeColor = System.Drawing.SystemColors.WindowText
Me.SaldoOng.Location = New System.Drawing.Point(432, 79)
Me.SaldoOng.MaxLength = 0
Me.SaldoOng.Name = "SaldoOng"
Me.SaldoOng.ReadOnly = True
Me.SaldoOng.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.SaldoOng.Size = New System.Drawing.Size(97, 20)
Me.SaldoOng.TabIndex = 4
Me.SaldoOng.TabStop = False
Me.SaldoOng.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
'
'Check1
'
Me.Check1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Check1.Location = New System.Drawing.Point(582, 58)
Me.Check1.Name = "Check1"
Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Check1.Size = New System.Drawing.Size(17, 17)
Me.Check1.TabIndex = 3
Me.Check1.UseVisualStyleBackColor = False
Me.Check1.Visible = False
'
'saldoProgetti
'
Me.saldoProgetti.AcceptsReturn = True
Me.saldoProgetti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.saldoProgetti.Cursor = System.Windows.Forms.Cursors.IBeam
Me.saldoProgetti.ForeColor = System.Drawing.SystemColors.WindowText
Me.saldoProgetti.Location = New System.Drawing.Point(625, 79)
Me.saldoProgetti.MaxLength = 0
Me.saldoProgetti.Name = "saldoProgetti"
Me.saldoProgetti.ReadOnly = True
Me.saldoProgetti.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.saldoProgetti.Size = New System.Drawing.Size(97, 20)
Me.saldoProgetti.TabIndex = 2
Me.saldoProgetti.TabStop = False
Me.saldoProgetti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
'
'Nr_Record
'
Me.Nr_Record.AcceptsReturn = True
Me.Nr_Record.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Nr_Record.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Nr_Record.ForeColor = System.Drawing.SystemColors.WindowText
Me.Nr_Record.Location = New System.Drawing.Point(744, 79)
Me.Nr_Record.MaxLength = 0
Me.Nr_Record.Name = "Nr_Record"
Me.Nr_Record.ReadOnly = True
Me.Nr_Record.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Nr_Record.Size = New System.Drawing.Size(73, 20)
Me.Nr_Record.TabIndex = 1
Me.Nr_Record.TabStop = False
'
'DcSedi
'
Me.DcSedi.FormattingEnabled = True
Me.DcSedi.Location = New System.Drawing.Point(455, 31)
Me.DcSedi.Name = "DcSedi"
Me.DcSedi.Size = New System.Drawing.Size(289, 21)
Me.DcSedi.TabIndex = 8
'
'ProgressBar1
'
Me.ProgressBar1.Location = New System.Drawing.Point(9, 104)
Me.ProgressBar1.Maximum = 10000
Me.ProgressBar1.Name = "ProgressBar1"
Me.ProgressBar1.Size = New System.Drawing.Size(1214, 9)
Me.ProgressBar1.TabIndex = 19
'
'DataGrid1
'
Me.DataGrid1.AllowUserToAddRows = False
Me.DataGrid1.AllowUserToDeleteRows = False
Me.DataGrid1.AllowUserToOrderColumns = True
Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
Me.DataGrid1.Location = New System.Drawing.Point(6, 120)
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
Me.DataGrid1.Size = New System.Drawing.Size(1222, 593)
Me.DataGrid1.StandardTab = True
Me.DataGrid1.TabIndex = 17
Me.DataGrid1.TabStop = False
Me.DataGrid1.VirtualMode = True
'
'Label8
'
Me.Label8.BackColor = System.Drawing.SystemColors.Control
Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label8.Location = New System.Drawing.Point(8, 120)
Me.Label8.Name = "Label8"
Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label8.Size = New System.Drawing.Size(337, 17)
Me.Label8.TabIndex = 26
'
'Label6
'
Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
Me.Label6.ForeColor = System.Drawing.Color.White
Me.Label6.Location = New System.Drawing.Point(12, 81)
Me.Label6.Name = "Label6"
Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label6.Size = New System.Drawing.Size(193, 17)
Me.Label6.TabIndex = 25
Me.Label6.Text = "Use P and L C/Account"
'
'Label5
'
Me.Label5.BackColor = System.Drawing.SystemColors.Control
Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label5.Location = New System.Drawing.Point(383, 34)
Me.Label5.Name = "Label5"
Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label5.Size = New System.Drawing.Size(66, 15)
Me.Label5.TabIndex = 16
Me.Label5.Text = "Branch"
Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Label9
'
Me.Label9.BackColor = System.Drawing.SystemColors.Control
Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label9.Location = New System.Drawing.Point(728, 61)
Me.Label9.Name = "Label9"
Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label9.Size = New System.Drawing.Size(106, 15)
Me.Label9.TabIndex = 15
Me.Label9.Text = "Last Rcd. Number"
Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
'
'Label7
'
Me.Label7.BackColor = System.Drawing.SystemColors.Control
Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label7.Location = New System.Drawing.Point(12, 34)
Me.Label7.Name = "Label7"
Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label7.Size = New System.Drawing.Size(41, 15)
Me.Label7.TabIndex = 14
Me.Label7.Text = "Date"
Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label1
'
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label1.Location = New System.Drawing.Point(161, 34)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(137, 15)
Me.Label1.TabIndex = 13
Me.Label1.Text = "Record Date"
Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Label2
'
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label2.Location = New System.Drawing.Point(12, 59)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(89, 15)
Me.Label2.TabIndex = 12
Me.Label2.Text = "Description"
Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label3
'
Me.Label3.BackColor = System.Drawing.SystemColors.Control
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label3.Location = New System.Drawing.Point(343, 82)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(89, 15)
Me.Label3.TabIndex = 11
Me.Label3.Text = "NGO Balance"
Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Label4
'
Me.Label4.BackColor = System.Drawing.SystemColors.Control
Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label4.Location = New System.Drawing.Point(528, 82)
Me.Label4.Name = "Label4"
Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label4.Size = New System.Drawing.Size(97, 15)
Me.Label4.TabIndex = 10
Me.Label4.Text = "Balance projects"
Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Label18
'
Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
Me.Label18.ForeColor = System.Drawing.Color.White
Me.Label18.Location = New System.Drawing.Point(470, 58)
Me.Label18.Name = "Label18"
Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label18.Size = New System.Drawing.Size(129, 17)
Me.Label18.TabIndex = 9
Me.Label18.Text = "Exclude NGO Quote"
Me.Label18.Visible = False
'
'Label21
'
Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label21.ForeColor = System.Drawing.Color.White
Me.Label21.Location = New System.Drawing.Point(-37, 0)
Me.Label21.Name = "Label21"
Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label21.Size = New System.Drawing.Size(1305, 26)
Me.Label21.TabIndex = 0
Me.Label21.Text = "Closing Balances by Field"
Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'ChiusuraPatrimonialiSedeAuto
'
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(1231, 721)
Me.Controls.Add(Me.Check2)
Me.Controls.Add(Me.Command9)
Me.Controls.Add(Me.Command4)
Me.Controls.Add(Me.Command3)
Me.Controls.Add(Me.Command8)
Me.Controls.Add(Me.ComboLingua)
Me.Controls.Add(Me.Data)
Me.Controls.Add(Me.DataReg)
Me.Controls.Add(Me.Descrizione)
Me.Controls.Add(Me.SaldoOng)
Me.Controls.Add(Me.Check1)
Me.Controls.Add(Me.saldoProgetti)
Me.Controls.Add(Me.Nr_Record)
Me.Controls.Add(Me.DcSedi)
Me.Controls.Add(Me.ProgressBar1)
Me.Controls.Add(Me.DataGrid1)
Me.Controls.Add(Me.Label8)
Me.Controls.Add(Me.Label6)
Me.Controls.Add(Me.Label5)
Me.Controls.Add(Me.Label9)
Me.Controls.Add(Me.Label7)
Me.Controls.Add(Me.Label2)
Me.Controls.Add(Me.Label3)
Me.Controls.Add(Me.Label4)
Me.Controls.Add(Me.Label18)
Me.Controls.Add(Me.Label21)
Me.Controls.Add(Me.Label1)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(4, 23)
Me.Name = "ChiusuraPatrimonialiSedeAuto"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents righe As System.Data.DataTable = New System.Data.DataTable
    Public WithEvents DcSedi As System.Windows.Forms.ComboBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
#End Region 
End Class
