<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_importa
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
	Public WithEvents Combo3 As System.Windows.Forms.ComboBox
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_importa))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Combo3 = New System.Windows.Forms.ComboBox
		Me.Command9 = New System.Windows.Forms.Button
		Me.Command7 = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.Combo3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo3.Location = New System.Drawing.Point(49, 40)
		Me.Combo3.Name = "Combo3"
		Me.Combo3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo3.Size = New System.Drawing.Size(305, 21)
		Me.Combo3.TabIndex = 5
		Me.Combo3.TabStop = False
		Me.Combo3.Text = "Select"
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command9.Location = New System.Drawing.Point(25, 84)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(161, 65)
		Me.Command9.TabIndex = 4
		Me.Command9.Text = "Import"
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command9.UseVisualStyleBackColor = False
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(194, 84)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(161, 65)
		Me.Command7.TabIndex = 3
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		Me.ProgressBar1.Location = New System.Drawing.Point(25, 160)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(329, 10)
		Me.ProgressBar1.TabIndex = 1
		Me.ProgressBar1.Visible = False
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-211, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(801, 29)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Utilities Import"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Label1.Location = New System.Drawing.Point(17, 181)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(344, 18)
		Me.Label1.TabIndex = 7
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(22, 64)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(333, 17)
		Me.Label3.TabIndex = 6
		Me.Label3.Visible = False
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(378, 204)
		Me.Controls.Add(Label1)
		Me.Controls.Add(Combo3)
		Me.Controls.Add(Command9)
		Me.Controls.Add(Command7)
		Me.Controls.Add(ProgressBar1)
		Me.Controls.Add(Label3)
		Me.Controls.Add(Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "Avvio_importa"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
#End Region 
End Class
