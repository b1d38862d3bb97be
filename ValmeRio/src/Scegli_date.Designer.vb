<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Scegli_date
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
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Iii As System.Windows.Forms.TextBox
	Public WithEvents Datafine As System.Windows.Forms.TextBox
	Public WithEvents Datainizio As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
	Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Scegli_date))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Datainizio = New System.Windows.Forms.TextBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Iii = New System.Windows.Forms.TextBox
		Me.Datafine = New System.Windows.Forms.TextBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.DatafinetransEtichetta = New System.Windows.Forms.Label
		Me.DatainiziotransEtichetta = New System.Windows.Forms.Label
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Datainizio.AcceptsReturn = True
		Me.Datainizio.BackColor = System.Drawing.Color.White
		Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datainizio.Location = New System.Drawing.Point(60, 24)
		Me.Datainizio.MaxLength = 0
		Me.Datainizio.Name = "Datainizio"
		Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datainizio.Size = New System.Drawing.Size(77, 20)
		Me.Datainizio.TabIndex = 4
		Me.Datainizio.TabStop = False
		Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.ToolTip1.SetToolTip(Me.Datainizio, "F8- Start Date Bookkeeping")
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(290, 120)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(113, 57)
		Me.Command4.TabIndex = 3
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Iii)
		Me.Frame1.Controls.Add(Me.Datafine)
		Me.Frame1.Controls.Add(Me.Datainizio)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.DatafinetransEtichetta)
		Me.Frame1.Controls.Add(Me.DatainiziotransEtichetta)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(2, 32)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(401, 81)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = False
		Me.Iii.AcceptsReturn = True
		Me.Iii.BackColor = System.Drawing.Color.Red
		Me.Iii.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iii.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iii.Location = New System.Drawing.Point(10, 53)
		Me.Iii.MaxLength = 0
		Me.Iii.Name = "Iii"
		Me.Iii.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iii.Size = New System.Drawing.Size(65, 20)
		Me.Iii.TabIndex = 8
		Me.Iii.TabStop = False
		Me.Iii.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Iii.Visible = False
		Me.Datafine.AcceptsReturn = True
		Me.Datafine.BackColor = System.Drawing.Color.White
		Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datafine.Location = New System.Drawing.Point(184, 24)
		Me.Datafine.MaxLength = 0
		Me.Datafine.Name = "Datafine"
		Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datafine.Size = New System.Drawing.Size(77, 20)
		Me.Datafine.TabIndex = 7
		Me.Datafine.TabStop = False
		Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(280, 16)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(113, 57)
		Me.Command1.TabIndex = 0
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.DatafinetransEtichetta.AutoSize = True
		Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DatafinetransEtichetta.Location = New System.Drawing.Point(152, 27)
		Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
		Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatafinetransEtichetta.Size = New System.Drawing.Size(20, 13)
		Me.DatafinetransEtichetta.TabIndex = 6
		Me.DatafinetransEtichetta.Text = "To"
		Me.DatainiziotransEtichetta.AutoSize = True
		Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(10, 27)
		Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
		Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(30, 13)
		Me.DatainiziotransEtichetta.TabIndex = 5
		Me.DatainiziotransEtichetta.Text = "From"
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 168)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(273, 9)
		Me.ProgressBar1.TabIndex = 9
		Me.ProgressBar1.Visible = False
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-88, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(585, 29)
		Me.Label21.TabIndex = 2
		Me.Label21.Text = "Select Date"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(408, 194)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "Scegli_date"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
