<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Correzione_Percipenti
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
	Public WithEvents Command13 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Label36 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Correzione_Percipenti))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command13 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.DataCombo3 = New System.Windows.Forms.ComboBox
		Me.DataCombo1 = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label36 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Command13.BackColor = System.Drawing.SystemColors.Control
		Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command13.Image = (CType(resources.GetObject("Command13.Image"), System.Drawing.Image))
		Me.Command13.Location = New System.Drawing.Point(226, 245)
		Me.Command13.Margin = New System.Windows.Forms.Padding(4)
		Me.Command13.Name = "Command13"
		Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command13.Size = New System.Drawing.Size(204, 70)
		Me.Command13.TabIndex = 7
		Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command13.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Command2)
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.DataCombo3)
		Me.Frame1.Controls.Add(Me.DataCombo1)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 39)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(439, 198)
		Me.Frame1.TabIndex = 2
		Me.Frame1.TabStop = False
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = (CType(resources.GetObject("Command2.Image"), System.Drawing.Image))
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(14, 107)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(204, 70)
		Me.Command2.TabIndex = 8
		Me.Command2.Text = "Delete"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = (CType(resources.GetObject("Command1.Image"), System.Drawing.Image))
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(218, 107)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(204, 70)
		Me.Command1.TabIndex = 5
		Me.Command1.Text = "Edit"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(106, 36)
		Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(321, 21)
		Me.DataCombo3.TabIndex = 0
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(106, 60)
		Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(105, 21)
		Me.DataCombo1.TabIndex = 1
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(11, 63)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(87, 15)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Inv. Date"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 39)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(87, 15)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Receiver"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label36.ForeColor = System.Drawing.Color.White
		Me.Label36.Location = New System.Drawing.Point(-169, 0)
		Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label36.Name = "Label36"
		Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label36.Size = New System.Drawing.Size(789, 29)
		Me.Label36.TabIndex = 6
		Me.Label36.Text = "Edit perceiver not Paid"
		Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(451, 318)
		Me.Controls.Add(Me.Command13)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label36)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "Correzione_Percipenti"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
