<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_Bilanci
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
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command26 As System.Windows.Forms.Button
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Bilanci))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command26 = New System.Windows.Forms.Button()
		Me.Command12 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(190, 118)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(175, 70)
		Me.Command2.TabIndex = 6
		Me.Command2.Text = "Donor"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		Me.Command26.BackColor = System.Drawing.SystemColors.Control
		Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command26.Image = CType(resources.GetObject("Command26.Image"), System.Drawing.Image)
		Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command26.Location = New System.Drawing.Point(11, 118)
		Me.Command26.Margin = New System.Windows.Forms.Padding(4)
		Me.Command26.Name = "Command26"
		Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command26.Size = New System.Drawing.Size(175, 70)
		Me.Command26.TabIndex = 5
		Me.Command26.Text = "View Trial B.s"
		Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command26.UseVisualStyleBackColor = False
		Me.Command12.BackColor = System.Drawing.SystemColors.Control
		Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command12.Image = CType(resources.GetObject("Command12.Image"), System.Drawing.Image)
		Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command12.Location = New System.Drawing.Point(11, 39)
		Me.Command12.Margin = New System.Windows.Forms.Padding(4)
		Me.Command12.Name = "Command12"
		Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command12.Size = New System.Drawing.Size(175, 70)
		Me.Command12.TabIndex = 4
		Me.Command12.Text = "Chart of Accounts"
		Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command12.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(190, 39)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(175, 70)
		Me.Command1.TabIndex = 3
		Me.Command1.Text = "Budget Items"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(190, 197)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(175, 70)
		Me.Command3.TabIndex = 0
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		Me.ProgressBar1.Location = New System.Drawing.Point(6, 275)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Size = New System.Drawing.Size(358, 10)
		Me.ProgressBar1.TabIndex = 2
		Me.ProgressBar1.Visible = False
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-238, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(855, 31)
		Me.Label21.TabIndex = 1
		Me.Label21.Text = "Compute Trial Bal."
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(378, 292)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command26)
		Me.Controls.Add(Me.Command12)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "Avvio_Bilanci"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
