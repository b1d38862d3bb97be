<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Scegli_Fatture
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
	Public WithEvents Datafine As System.Windows.Forms.TextBox
	Public WithEvents Datainizio As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents DCContatti As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
	Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Scegli_Fatture))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Datafine = New System.Windows.Forms.TextBox
		Me.Datainizio = New System.Windows.Forms.TextBox
		Me.DCContatti = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.DatafinetransEtichetta = New System.Windows.Forms.Label
		Me.DatainiziotransEtichetta = New System.Windows.Forms.Label
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Datafine)
		Me.Frame1.Controls.Add(Datainizio)
		Me.Frame1.Controls.Add(DCContatti)
		Me.Frame1.Controls.Add(Label1)
		Me.Frame1.Controls.Add(DatafinetransEtichetta)
		Me.Frame1.Controls.Add(DatainiziotransEtichetta)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(5, 42)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(388, 105)
		Me.Frame1.TabIndex = 2
		Me.Frame1.TabStop = False
		Me.Datafine.AcceptsReturn = True
		Me.Datafine.BackColor = System.Drawing.Color.White
		Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datafine.Location = New System.Drawing.Point(182, 77)
		Me.Datafine.MaxLength = 0
		Me.Datafine.Name = "Datafine"
		Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datafine.Size = New System.Drawing.Size(81, 22)
		Me.Datafine.TabIndex = 7
		Me.Datafine.TabStop = False
		Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Datainizio.AcceptsReturn = True
		Me.Datainizio.BackColor = System.Drawing.Color.White
		Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datainizio.Location = New System.Drawing.Point(54, 77)
		Me.Datainizio.MaxLength = 0
		Me.Datainizio.Name = "Datainizio"
		Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datainizio.Size = New System.Drawing.Size(81, 22)
		Me.Datainizio.TabIndex = 4
		Me.Datainizio.TabStop = False
		Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.DCContatti.Location = New System.Drawing.Point(4, 26)
		Me.DCContatti.Name = "DCContatti"
		Me.DCContatti.FormattingEnabled = True
		Me.DCContatti.Size = New System.Drawing.Size(369, 24)
		Me.DCContatti.TabIndex = 0
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromARGB(0, 0, 128)
		Me.Label1.Location = New System.Drawing.Point(4, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(89, 17)
		Me.Label1.TabIndex = 8
		Me.Label1.Text = "Name"
		DatafinetransEtichetta.AutoSize = True
		DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
		DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromARGB(0, 0, 128)
		DatafinetransEtichetta.Location = New System.Drawing.Point(145, 80)
		DatafinetransEtichetta.Name = "DatafinetransEtichetta"
		DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		DatafinetransEtichetta.Size = New System.Drawing.Size(20, 17)
		DatafinetransEtichetta.TabIndex = 6
		DatafinetransEtichetta.Text = "To"
		DatainiziotransEtichetta.AutoSize = True
		DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
		DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromARGB(0, 0, 128)
		DatainiziotransEtichetta.Location = New System.Drawing.Point(4, 80)
		DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
		DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		DatainiziotransEtichetta.Size = New System.Drawing.Size(29, 17)
		DatainiziotransEtichetta.TabIndex = 5
		DatainiziotransEtichetta.Text = "From"
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(312, 179)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(81, 49)
		Me.Command4.TabIndex = 10
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(231, 179)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(81, 49)
		Me.Command1.TabIndex = 1
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.ProgressBar1.Location = New System.Drawing.Point(5, 154)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Size = New System.Drawing.Size(388, 9)
		Me.ProgressBar1.TabIndex = 9
		Me.ProgressBar1.Visible = False
		Me.Label21.BackColor = System.Drawing.Color.FromARGB(128, 128, 255)
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-93, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(585, 29)
		Me.Label21.TabIndex = 3
		Me.Label21.Text = "Select Date"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(398, 230)
		Me.Controls.Add(Command4)
		Me.Controls.Add(Frame1)
		Me.Controls.Add(ProgressBar1)
		Me.Controls.Add(Command1)
		Me.Controls.Add(Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "Scegli_Fatture"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
