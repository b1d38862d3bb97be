<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreadblocaleArea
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
	Public WithEvents Idsede As System.Windows.Forms.TextBox
	Public WithEvents Città As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents DataInvio As System.Windows.Forms.TextBox
	Public WithEvents Elenco As New DataTable
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents lblStep3 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreadblocaleArea))
Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.Check2 = New System.Windows.Forms.CheckBox()
Me.Idsede = New System.Windows.Forms.TextBox()
Me.Città = New System.Windows.Forms.TextBox()
Me.Command4 = New System.Windows.Forms.Button()
Me.Command1 = New System.Windows.Forms.Button()
Me.DataInvio = New System.Windows.Forms.TextBox()
Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
Me.Label8 = New System.Windows.Forms.Label()
Me.Label1 = New System.Windows.Forms.Label()
Me.Label2 = New System.Windows.Forms.Label()
Me.Label6 = New System.Windows.Forms.Label()
Me.lblStep3 = New System.Windows.Forms.Label()
Me.Label21 = New System.Windows.Forms.Label()
Me.DataGrid1 = New System.Windows.Forms.DataGridView()
CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'Check2
'
Me.Check2.BackColor = System.Drawing.SystemColors.Control
Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Check2.Location = New System.Drawing.Point(284, 274)
Me.Check2.Margin = New System.Windows.Forms.Padding(4)
Me.Check2.Name = "Check2"
Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Check2.Size = New System.Drawing.Size(28, 17)
Me.Check2.TabIndex = 13
Me.Check2.UseVisualStyleBackColor = False
'
'Idsede
'
Me.Idsede.AcceptsReturn = True
Me.Idsede.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Idsede.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Idsede.ForeColor = System.Drawing.SystemColors.WindowText
Me.Idsede.Location = New System.Drawing.Point(40, 226)
Me.Idsede.Margin = New System.Windows.Forms.Padding(4)
Me.Idsede.MaxLength = 0
Me.Idsede.Name = "Idsede"
Me.Idsede.ReadOnly = True
Me.Idsede.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Idsede.Size = New System.Drawing.Size(53, 20)
Me.Idsede.TabIndex = 8
Me.Idsede.TabStop = False
'
'Città
'
Me.Città.AcceptsReturn = True
Me.Città.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Città.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Città.ForeColor = System.Drawing.SystemColors.WindowText
Me.Città.Location = New System.Drawing.Point(137, 226)
Me.Città.Margin = New System.Windows.Forms.Padding(4)
Me.Città.MaxLength = 0
Me.Città.Name = "Città"
Me.Città.ReadOnly = True
Me.Città.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Città.Size = New System.Drawing.Size(235, 20)
Me.Città.TabIndex = 7
Me.Città.TabStop = False
'
'Command4
'
Me.Command4.BackColor = System.Drawing.SystemColors.Control
Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
Me.Command4.Location = New System.Drawing.Point(380, 128)
Me.Command4.Margin = New System.Windows.Forms.Padding(4)
Me.Command4.Name = "Command4"
Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command4.Size = New System.Drawing.Size(171, 70)
Me.Command4.TabIndex = 6
Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command4.UseVisualStyleBackColor = False
'
'Command1
'
Me.Command1.BackColor = System.Drawing.SystemColors.Control
Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
Me.Command1.Location = New System.Drawing.Point(380, 207)
Me.Command1.Margin = New System.Windows.Forms.Padding(4)
Me.Command1.Name = "Command1"
Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command1.Size = New System.Drawing.Size(171, 70)
Me.Command1.TabIndex = 5
Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command1.UseVisualStyleBackColor = False
'
'DataInvio
'
Me.DataInvio.AcceptsReturn = True
Me.DataInvio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.DataInvio.Cursor = System.Windows.Forms.Cursors.IBeam
Me.DataInvio.ForeColor = System.Drawing.SystemColors.WindowText
Me.DataInvio.Location = New System.Drawing.Point(184, 248)
Me.DataInvio.Margin = New System.Windows.Forms.Padding(4)
Me.DataInvio.MaxLength = 0
Me.DataInvio.Name = "DataInvio"
Me.DataInvio.ReadOnly = True
Me.DataInvio.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.DataInvio.Size = New System.Drawing.Size(128, 20)
Me.DataInvio.TabIndex = 4
Me.DataInvio.TabStop = False
'
'ProgressBar1
'
Me.ProgressBar1.Location = New System.Drawing.Point(13, 295)
Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
Me.ProgressBar1.Maximum = 10000
Me.ProgressBar1.Name = "ProgressBar1"
Me.ProgressBar1.Size = New System.Drawing.Size(535, 10)
Me.ProgressBar1.TabIndex = 12
'
'Label8
'
Me.Label8.BackColor = System.Drawing.SystemColors.Control
Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label8.Location = New System.Drawing.Point(13, 275)
Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.Label8.Name = "Label8"
Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label8.Size = New System.Drawing.Size(250, 15)
Me.Label8.TabIndex = 14
Me.Label8.Text = "Do not send any more financial statements"
'
'Label1
'
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label1.Location = New System.Drawing.Point(13, 227)
Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(28, 15)
Me.Label1.TabIndex = 11
Me.Label1.Text = "Nr"
Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'Label2
'
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label2.Location = New System.Drawing.Point(93, 227)
Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(44, 15)
Me.Label2.TabIndex = 10
Me.Label2.Text = "Area"
Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'Label6
'
Me.Label6.BackColor = System.Drawing.SystemColors.Control
Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.Label6.Location = New System.Drawing.Point(13, 249)
Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.Label6.Name = "Label6"
Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label6.Size = New System.Drawing.Size(172, 21)
Me.Label6.TabIndex = 9
Me.Label6.Text = "Update date"
'
'lblStep3
'
Me.lblStep3.AutoSize = True
Me.lblStep3.BackColor = System.Drawing.SystemColors.Control
Me.lblStep3.Cursor = System.Windows.Forms.Cursors.Default
Me.lblStep3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.lblStep3.Location = New System.Drawing.Point(13, 207)
Me.lblStep3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.lblStep3.Name = "lblStep3"
Me.lblStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblStep3.Size = New System.Drawing.Size(184, 13)
Me.lblStep3.TabIndex = 3
Me.lblStep3.Text = "While waiting, choose coordination...."
Me.lblStep3.TextAlign = System.Drawing.ContentAlignment.TopCenter
'
'Label21
'
Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label21.ForeColor = System.Drawing.Color.White
Me.Label21.Location = New System.Drawing.Point(-71, 0)
Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
Me.Label21.Name = "Label21"
Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label21.Size = New System.Drawing.Size(700, 29)
Me.Label21.TabIndex = 2
Me.Label21.Text = "Create Area database"
Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'DataGrid1
'
Me.DataGrid1.AllowUserToAddRows = False
Me.DataGrid1.AllowUserToDeleteRows = False
Me.DataGrid1.AllowUserToOrderColumns = True
Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
Me.DataGrid1.ColumnHeadersHeight = 29
DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
Me.DataGrid1.Location = New System.Drawing.Point(13, 34)
Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
Me.DataGrid1.Name = "DataGrid1"
Me.DataGrid1.ReadOnly = True
DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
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
Me.DataGrid1.Size = New System.Drawing.Size(337, 164)
Me.DataGrid1.StandardTab = True
Me.DataGrid1.TabIndex = 31
Me.DataGrid1.TabStop = False
Me.DataGrid1.VirtualMode = True
'
'CreadblocaleArea
'
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(559, 311)
Me.Controls.Add(Me.DataGrid1)
Me.Controls.Add(Me.Check2)
Me.Controls.Add(Me.Idsede)
Me.Controls.Add(Me.Città)
Me.Controls.Add(Me.Command4)
Me.Controls.Add(Me.Command1)
Me.Controls.Add(Me.DataInvio)
Me.Controls.Add(Me.ProgressBar1)
Me.Controls.Add(Me.Label1)
Me.Controls.Add(Me.Label2)
Me.Controls.Add(Me.Label6)
Me.Controls.Add(Me.lblStep3)
Me.Controls.Add(Me.Label21)
Me.Controls.Add(Me.Label8)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.Margin = New System.Windows.Forms.Padding(4)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "CreadblocaleArea"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
#End Region 
End Class
