<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Anagrafica_unisci_14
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
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Nome As System.Windows.Forms.TextBox
	Public WithEvents PIva As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DCContatti As System.Windows.Forms.ComboBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
#End Region
	Public WithEvents DataGrid1 As DataGridView
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Anagrafica_unisci_14))
Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.Frame1 = New System.Windows.Forms.GroupBox()
Me.Button5 = New System.Windows.Forms.Button()
Me.CheckDoubled = New System.Windows.Forms.CheckBox()
Me.Label5 = New System.Windows.Forms.Label()
Me.Command1 = New System.Windows.Forms.Button()
Me.Command3 = New System.Windows.Forms.Button()
Me.Command4 = New System.Windows.Forms.Button()
Me.Nome = New System.Windows.Forms.TextBox()
Me.PIva = New System.Windows.Forms.TextBox()
Me.DataCombo1 = New System.Windows.Forms.ComboBox()
Me.DataCombo2 = New System.Windows.Forms.ComboBox()
Me.DCContatti = New System.Windows.Forms.ComboBox()
Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
Me.Label4 = New System.Windows.Forms.Label()
Me.Label6 = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.Label3 = New System.Windows.Forms.Label()
Me.Label2 = New System.Windows.Forms.Label()
Me.DataGrid1 = New System.Windows.Forms.DataGridView()
Me.Label21 = New System.Windows.Forms.Label()
Me.Frame1.SuspendLayout()
CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'Frame1
'
Me.Frame1.BackColor = System.Drawing.SystemColors.Control
Me.Frame1.Controls.Add(Me.Button5)
Me.Frame1.Controls.Add(Me.CheckDoubled)
Me.Frame1.Controls.Add(Me.Label5)
Me.Frame1.Controls.Add(Me.Command1)
Me.Frame1.Controls.Add(Me.Command3)
Me.Frame1.Controls.Add(Me.Command4)
Me.Frame1.Controls.Add(Me.Nome)
Me.Frame1.Controls.Add(Me.PIva)
Me.Frame1.Controls.Add(Me.DataCombo1)
Me.Frame1.Controls.Add(Me.DataCombo2)
Me.Frame1.Controls.Add(Me.DCContatti)
Me.Frame1.Controls.Add(Me.ProgressBar1)
Me.Frame1.Controls.Add(Me.Label4)
Me.Frame1.Controls.Add(Me.Label6)
Me.Frame1.Controls.Add(Me.Label1)
Me.Frame1.Controls.Add(Me.Label3)
Me.Frame1.Controls.Add(Me.Label2)
Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Frame1.Location = New System.Drawing.Point(3, 32)
Me.Frame1.Name = "Frame1"
Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Frame1.Size = New System.Drawing.Size(925, 112)
Me.Frame1.TabIndex = 0
Me.Frame1.TabStop = false
'
'Button5
'
Me.Button5.BackColor = System.Drawing.SystemColors.Control
Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
Me.Button5.Image = CType(resources.GetObject("Button5.Image"),System.Drawing.Image)
Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Button5.Location = New System.Drawing.Point(628, 48)
Me.Button5.Margin = New System.Windows.Forms.Padding(4)
Me.Button5.Name = "Button5"
Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Button5.Size = New System.Drawing.Size(89, 49)
Me.Button5.TabIndex = 47
Me.Button5.Text = "Export Selected"
Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Button5.UseVisualStyleBackColor = false
'
'CheckDoubled
'
Me.CheckDoubled.BackColor = System.Drawing.SystemColors.Control
Me.CheckDoubled.Cursor = System.Windows.Forms.Cursors.Default
Me.CheckDoubled.ForeColor = System.Drawing.SystemColors.ControlText
Me.CheckDoubled.Location = New System.Drawing.Point(511, 82)
Me.CheckDoubled.Margin = New System.Windows.Forms.Padding(4)
Me.CheckDoubled.Name = "CheckDoubled"
Me.CheckDoubled.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.CheckDoubled.Size = New System.Drawing.Size(15, 15)
Me.CheckDoubled.TabIndex = 26
Me.CheckDoubled.UseVisualStyleBackColor = false
'
'Label5
'
Me.Label5.BackColor = System.Drawing.SystemColors.Control
Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
Me.Label5.Location = New System.Drawing.Point(438, 82)
Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.Label5.Name = "Label5"
Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label5.Size = New System.Drawing.Size(65, 15)
Me.Label5.TabIndex = 27
Me.Label5.Text = "Duplicated"
Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Command1
'
Me.Command1.BackColor = System.Drawing.SystemColors.Control
Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command1.Image = CType(resources.GetObject("Command1.Image"),System.Drawing.Image)
Me.Command1.Location = New System.Drawing.Point(726, 48)
Me.Command1.Name = "Command1"
Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command1.Size = New System.Drawing.Size(89, 49)
Me.Command1.TabIndex = 12
Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command1.UseVisualStyleBackColor = false
'
'Command3
'
Me.Command3.BackColor = System.Drawing.SystemColors.Control
Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command3.Image = CType(resources.GetObject("Command3.Image"),System.Drawing.Image)
Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command3.Location = New System.Drawing.Point(530, 48)
Me.Command3.Name = "Command3"
Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command3.Size = New System.Drawing.Size(89, 49)
Me.Command3.TabIndex = 11
Me.Command3.Text = "Reset filter"
Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command3.UseVisualStyleBackColor = false
'
'Command4
'
Me.Command4.BackColor = System.Drawing.SystemColors.Control
Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command4.Image = CType(resources.GetObject("Command4.Image"),System.Drawing.Image)
Me.Command4.Location = New System.Drawing.Point(824, 48)
Me.Command4.Name = "Command4"
Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command4.Size = New System.Drawing.Size(89, 49)
Me.Command4.TabIndex = 10
Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command4.UseVisualStyleBackColor = false
'
'Nome
'
Me.Nome.AcceptsReturn = true
Me.Nome.BackColor = System.Drawing.SystemColors.Window
Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
Me.Nome.Location = New System.Drawing.Point(142, 35)
Me.Nome.MaxLength = 0
Me.Nome.Name = "Nome"
Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Nome.Size = New System.Drawing.Size(289, 20)
Me.Nome.TabIndex = 1
'
'PIva
'
Me.PIva.AcceptsReturn = true
Me.PIva.BackColor = System.Drawing.SystemColors.Window
Me.PIva.Cursor = System.Windows.Forms.Cursors.IBeam
Me.PIva.ForeColor = System.Drawing.SystemColors.WindowText
Me.PIva.Location = New System.Drawing.Point(142, 57)
Me.PIva.MaxLength = 0
Me.PIva.Name = "PIva"
Me.PIva.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.PIva.Size = New System.Drawing.Size(289, 20)
Me.PIva.TabIndex = 2
'
'DataCombo1
'
Me.DataCombo1.FormattingEnabled = true
Me.DataCombo1.Location = New System.Drawing.Point(142, 12)
Me.DataCombo1.Name = "DataCombo1"
Me.DataCombo1.Size = New System.Drawing.Size(289, 21)
Me.DataCombo1.TabIndex = 0
'
'DataCombo2
'
Me.DataCombo2.FormattingEnabled = true
Me.DataCombo2.Location = New System.Drawing.Point(142, 79)
Me.DataCombo2.Name = "DataCombo2"
Me.DataCombo2.Size = New System.Drawing.Size(289, 21)
Me.DataCombo2.TabIndex = 3
'
'DCContatti
'
Me.DCContatti.FormattingEnabled = true
Me.DCContatti.Location = New System.Drawing.Point(508, 12)
Me.DCContatti.Name = "DCContatti"
Me.DCContatti.Size = New System.Drawing.Size(337, 21)
Me.DCContatti.TabIndex = 4
'
'ProgressBar1
'
Me.ProgressBar1.Location = New System.Drawing.Point(10, 120)
Me.ProgressBar1.Maximum = 10000
Me.ProgressBar1.Name = "ProgressBar1"
Me.ProgressBar1.Size = New System.Drawing.Size(1113, 10)
Me.ProgressBar1.TabIndex = 15
Me.ProgressBar1.Visible = false
'
'Label4
'
Me.Label4.BackColor = System.Drawing.SystemColors.Control
Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
Me.Label4.Location = New System.Drawing.Point(437, 15)
Me.Label4.Name = "Label4"
Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label4.Size = New System.Drawing.Size(65, 15)
Me.Label4.TabIndex = 14
Me.Label4.Text = "Move to"
Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label6
'
Me.Label6.BackColor = System.Drawing.SystemColors.Control
Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
Me.Label6.Location = New System.Drawing.Point(11, 82)
Me.Label6.Name = "Label6"
Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label6.Size = New System.Drawing.Size(125, 15)
Me.Label6.TabIndex = 9
Me.Label6.Text = "Country"
Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label1
'
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
Me.Label1.Location = New System.Drawing.Point(11, 37)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(89, 15)
Me.Label1.TabIndex = 8
Me.Label1.Text = "Find String"
Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label3
'
Me.Label3.BackColor = System.Drawing.SystemColors.Control
Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
Me.Label3.Location = New System.Drawing.Point(11, 59)
Me.Label3.Name = "Label3"
Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label3.Size = New System.Drawing.Size(134, 15)
Me.Label3.TabIndex = 7
Me.Label3.Text = "VAT/Tin Number"
Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label2
'
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
Me.Label2.Location = New System.Drawing.Point(11, 15)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(89, 15)
Me.Label2.TabIndex = 5
Me.Label2.Text = "Kind"
Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'DataGrid1
'
Me.DataGrid1.AllowUserToAddRows = false
Me.DataGrid1.AllowUserToDeleteRows = false
Me.DataGrid1.AllowUserToOrderColumns = true
Me.DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle4
Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
Me.DataGrid1.Location = New System.Drawing.Point(3, 150)
Me.DataGrid1.Name = "DataGrid1"
Me.DataGrid1.ReadOnly = true
DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
Me.DataGrid1.RowTemplate.Height = 18
Me.DataGrid1.RowTemplate.ReadOnly = true
Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
Me.DataGrid1.ShowCellErrors = false
Me.DataGrid1.ShowEditingIcon = false
Me.DataGrid1.ShowRowErrors = false
Me.DataGrid1.Size = New System.Drawing.Size(925, 443)
Me.DataGrid1.StandardTab = true
Me.DataGrid1.TabIndex = 17
Me.DataGrid1.TabStop = false
Me.DataGrid1.VirtualMode = true
'
'Label21
'
Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer))
Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label21.ForeColor = System.Drawing.Color.White
Me.Label21.Location = New System.Drawing.Point(-32, -1)
Me.Label21.Name = "Label21"
Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label21.Size = New System.Drawing.Size(994, 30)
Me.Label21.TabIndex = 6
Me.Label21.Text = "Group Deb/Creditor"
Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Anagrafica_unisci_14
'
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(934, 599)
Me.Controls.Add(Me.Frame1)
Me.Controls.Add(Me.DataGrid1)
Me.Controls.Add(Me.Label21)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.MinimizeBox = false
Me.Name = "Anagrafica_unisci_14"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Frame1.ResumeLayout(false)
Me.Frame1.PerformLayout
CType(Me.DataGrid1,System.ComponentModel.ISupportInitialize).EndInit
Me.ResumeLayout(false)

End Sub
	Public WithEvents CheckDoubled As System.Windows.Forms.CheckBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Button5 As System.Windows.Forms.Button
End Class
