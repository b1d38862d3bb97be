<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Conti_Struttura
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
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Conti_Struttura))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command5 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.DataGrid2 = New System.Windows.Forms.DataGridView
		Me.DataCombo1 = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
		Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command5.Location = New System.Drawing.Point(747, 414)
		Me.Command5.Margin = New System.Windows.Forms.Padding(4)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(161, 80)
		Me.Command5.TabIndex = 5
		Me.Command5.Text = "Upload All Accounts"
		Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command5.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(747, 325)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(161, 80)
		Me.Command1.TabIndex = 4
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(747, 236)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(161, 80)
		Me.Command2.TabIndex = 0
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(747, 502)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(161, 80)
		Me.Command4.TabIndex = 2
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		DataGrid2.AllowUserToAddRows = False
		DataGrid2.AllowUserToDeleteRows = False
		DataGrid2.AllowUserToOrderColumns = True
		DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		DataGrid2.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.[Single]
		DataGrid2.EditMode = DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(11, 69)
		Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid2.Name = "DataGrid2"
		DataGrid2.ReadOnly = True
		DataGrid2.RowHeadersWidth = 20
		DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
		DataGrid2.RowTemplate.Height = 16
		DataGrid2.RowTemplate.ReadOnly = True
		DataGrid2.RowTemplate.Resizable = DataGridViewTriState.[True]
		DataGrid2.SelectionMode = DataGridViewSelectionMode.FullRowSelect
		DataGrid2.ShowCellErrors = False
		DataGrid2.ShowEditingIcon = False
		DataGrid2.ShowRowErrors = False
		Me.DataGrid2.Size = New System.Drawing.Size(723, 523)
		DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 3
		Me.DataGrid2.TabStop = False
		DataGrid2.VirtualMode = True
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(81, 32)
		Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(600, 21)
		Me.DataCombo1.TabIndex = 6
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 34)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(71, 21)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "Account"
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-327, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1569, 26)
		Me.Label21.TabIndex = 1
		Me.Label21.Text = "Account management own costs"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(915, 598)
		Me.Controls.Add(Me.Command5)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.DataGrid2)
		Me.Controls.Add(Me.DataCombo1)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(95, 54)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "Conti_Struttura"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
