<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_contabilita_Visualizzazioni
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
	Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Command29 As System.Windows.Forms.Button
    Public WithEvents Command28 As System.Windows.Forms.Button
	Public WithEvents Command27 As System.Windows.Forms.Button
    Public WithEvents Command14 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command26 As System.Windows.Forms.Button
    Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_contabilita_Visualizzazioni))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.Text2 = New System.Windows.Forms.TextBox
Me.Command29 = New System.Windows.Forms.Button
Me.Command28 = New System.Windows.Forms.Button
Me.Command27 = New System.Windows.Forms.Button
Me.Command14 = New System.Windows.Forms.Button
Me.Command8 = New System.Windows.Forms.Button
Me.Command11 = New System.Windows.Forms.Button
Me.Command26 = New System.Windows.Forms.Button
Me.Button1 = New System.Windows.Forms.Button
Me.Command18 = New System.Windows.Forms.Button
Me.Label21 = New System.Windows.Forms.Label
Me.SuspendLayout()
Me.Text2.AcceptsReturn = True
Me.Text2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
Me.Text2.Location = New System.Drawing.Point(8, 32)
Me.Text2.MaxLength = 0
Me.Text2.Name = "Text2"
Me.Text2.ReadOnly = True
Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Text2.Size = New System.Drawing.Size(193, 20)
Me.Text2.TabIndex = 3
Me.Text2.TabStop = False
Me.Text2.Text = "Text1"
Me.Command29.BackColor = System.Drawing.SystemColors.Control
Me.Command29.Cursor = System.Windows.Forms.Cursors.Default
Me.Command29.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command29.Image = CType(resources.GetObject("Command29.Image"),System.Drawing.Image)
Me.Command29.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command29.Location = New System.Drawing.Point(206, 156)
Me.Command29.Name = "Command29"
Me.Command29.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command29.Size = New System.Drawing.Size(187, 72)
Me.Command29.TabIndex = 1
Me.Command29.Text = "Expenses not Reported"
Me.Command29.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command29.UseVisualStyleBackColor = false
Me.Command28.BackColor = System.Drawing.SystemColors.Control
Me.Command28.Cursor = System.Windows.Forms.Cursors.Default
Me.Command28.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command28.Image = CType(resources.GetObject("Command28.Image"),System.Drawing.Image)
Me.Command28.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command28.Location = New System.Drawing.Point(-1, 240)
Me.Command28.Name = "Command28"
Me.Command28.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command28.Size = New System.Drawing.Size(187, 72)
Me.Command28.TabIndex = 2
Me.Command28.Text = "Purchases Loco"
Me.Command28.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command28.UseVisualStyleBackColor = false
Me.Command28.Visible = false
Me.Command27.BackColor = System.Drawing.SystemColors.Control
Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command27.Image = CType(resources.GetObject("Command27.Image"),System.Drawing.Image)
Me.Command27.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command27.Location = New System.Drawing.Point(399, 156)
Me.Command27.Name = "Command27"
Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command27.Size = New System.Drawing.Size(187, 72)
Me.Command27.TabIndex = 3
Me.Command27.Text = "Payslip"
Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command27.UseVisualStyleBackColor = false
Me.Command14.BackColor = System.Drawing.SystemColors.Control
Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command14.Image = CType(resources.GetObject("Command14.Image"),System.Drawing.Image)
Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command14.Location = New System.Drawing.Point(13, 78)
Me.Command14.Name = "Command14"
Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command14.Size = New System.Drawing.Size(187, 72)
Me.Command14.TabIndex = 0
Me.Command14.Text = "Bookkeeping"
Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command14.UseVisualStyleBackColor = false
Me.Command8.BackColor = System.Drawing.SystemColors.Control
Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command8.Image = CType(resources.GetObject("Command8.Image"),System.Drawing.Image)
Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command8.Location = New System.Drawing.Point(15, 156)
Me.Command8.Name = "Command8"
Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command8.Size = New System.Drawing.Size(187, 72)
Me.Command8.TabIndex = 5
Me.Command8.Text = "Transfers"
Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command8.UseVisualStyleBackColor = false
Me.Command11.BackColor = System.Drawing.SystemColors.Control
Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command11.Image = CType(resources.GetObject("Command11.Image"),System.Drawing.Image)
Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command11.Location = New System.Drawing.Point(206, 78)
Me.Command11.Name = "Command11"
Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command11.Size = New System.Drawing.Size(187, 72)
Me.Command11.TabIndex = 7
Me.Command11.Text = "Control Diversions"
Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command11.UseVisualStyleBackColor = false
Me.Command26.BackColor = System.Drawing.SystemColors.Control
Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command26.Image = CType(resources.GetObject("Command26.Image"),System.Drawing.Image)
Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Command26.Location = New System.Drawing.Point(399, 78)
Me.Command26.Name = "Command26"
Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command26.Size = New System.Drawing.Size(187, 72)
Me.Command26.TabIndex = 6
Me.Command26.Text = "Funds availability"
Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Command26.UseVisualStyleBackColor = false
Me.Button1.BackColor = System.Drawing.SystemColors.Control
Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Button1.Image = CType(resources.GetObject("Button1.Image"),System.Drawing.Image)
Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
Me.Button1.Location = New System.Drawing.Point(13, 255)
Me.Button1.Name = "Button1"
Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Button1.Size = New System.Drawing.Size(153, 57)
Me.Button1.TabIndex = 20
Me.Button1.Text = "Records BADGE"
Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
Me.Button1.UseVisualStyleBackColor = false
Me.Button1.Visible = false
Me.Command18.BackColor = System.Drawing.SystemColors.Control
Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
Me.Command18.Image = CType(resources.GetObject("Command18.Image"),System.Drawing.Image)
Me.Command18.Location = New System.Drawing.Point(399, 240)
Me.Command18.Name = "Command18"
Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Command18.Size = New System.Drawing.Size(187, 72)
Me.Command18.TabIndex = 1
Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
Me.Command18.UseVisualStyleBackColor = false
Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Label21.ForeColor = System.Drawing.Color.White
Me.Label21.Location = New System.Drawing.Point(-360, 0)
Me.Label21.Name = "Label21"
Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label21.Size = New System.Drawing.Size(1315, 29)
Me.Label21.TabIndex = 0
Me.Label21.Text = "View Bookkeeping"
Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(594, 321)
Me.Controls.Add(Me.Command29)
Me.Controls.Add(Me.Button1)
Me.Controls.Add(Me.Command28)
Me.Controls.Add(Me.Command27)
Me.Controls.Add(Me.Text2)
Me.Controls.Add(Me.Command14)
Me.Controls.Add(Me.Command8)
Me.Controls.Add(Me.Command11)
Me.Controls.Add(Me.Command18)
Me.Controls.Add(Me.Command26)
Me.Controls.Add(Me.Label21)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
Me.Location = New System.Drawing.Point(18, 51)
Me.MaximizeBox = false
Me.Name = "Avvio_contabilita_Visualizzazioni"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.ResumeLayout(false)
Me.PerformLayout
End Sub
    Public WithEvents Button1 As Button
#End Region 
End Class
