<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambiaIsoValuta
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
	Public WithEvents Command35 As System.Windows.Forms.Button
	Public WithEvents DataInizio As System.Windows.Forms.TextBox
	Public WithEvents Tasso As System.Windows.Forms.TextBox
	Public WithEvents DCValute0 As System.Windows.Forms.ComboBox
	Public WithEvents DCValute1 As System.Windows.Forms.ComboBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label0 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambiaIsoValuta))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command35 = New System.Windows.Forms.Button
		Me.DataInizio = New System.Windows.Forms.TextBox
		Me.Tasso = New System.Windows.Forms.TextBox
		Me.DCValute0 = New System.Windows.Forms.ComboBox
		Me.DCValute1 = New System.Windows.Forms.ComboBox
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label0 = New System.Windows.Forms.Label
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(198, 208)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(145, 49)
		Me.Command1.TabIndex = 10
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.Command35.BackColor = System.Drawing.SystemColors.Control
		Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
		Me.Command35.Location = New System.Drawing.Point(349, 208)
		Me.Command35.Name = "Command35"
		Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command35.Size = New System.Drawing.Size(145, 49)
		Me.Command35.TabIndex = 9
		Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command35.UseVisualStyleBackColor = False
		Me.DataInizio.AcceptsReturn = True
		Me.DataInizio.BackColor = System.Drawing.Color.White
		Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio.Location = New System.Drawing.Point(151, 88)
		Me.DataInizio.MaxLength = 0
		Me.DataInizio.Name = "DataInizio"
		Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio.Size = New System.Drawing.Size(92, 20)
		Me.DataInizio.TabIndex = 2
		Me.Tasso.AcceptsReturn = True
		Me.Tasso.BackColor = System.Drawing.Color.White
		Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Tasso.Location = New System.Drawing.Point(151, 110)
		Me.Tasso.MaxLength = 0
		Me.Tasso.Name = "Tasso"
		Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Tasso.Size = New System.Drawing.Size(192, 20)
		Me.Tasso.TabIndex = 3
		Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.DCValute0.FormattingEnabled = True
		Me.DCValute0.Location = New System.Drawing.Point(151, 40)
		Me.DCValute0.Name = "DCValute0"
		Me.DCValute0.Size = New System.Drawing.Size(73, 21)
		Me.DCValute0.TabIndex = 0
		Me.DCValute1.FormattingEnabled = True
		Me.DCValute1.Location = New System.Drawing.Point(151, 64)
		Me.DCValute1.Name = "DCValute1"
		Me.DCValute1.Size = New System.Drawing.Size(73, 21)
		Me.DCValute1.TabIndex = 1
		Me.ProgressBar1.Location = New System.Drawing.Point(12, 192)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(482, 10)
		Me.ProgressBar1.TabIndex = 11
		Me.ProgressBar1.Visible = False
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(- 75, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(649, 28)
		Me.Label25.TabIndex = 8
		Me.Label25.Text = "Replace Iso Curr"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(12, 113)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(113, 17)
		Me.Label3.TabIndex = 7
		Me.Label3.Text = "Exch. Rate"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(12, 91)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(113, 17)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "Commencement Date"
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(12, 68)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(113, 17)
		Me.Label1.TabIndex = 5
		Me.Label1.Text = "New Currency"
		Me.Label0.BackColor = System.Drawing.SystemColors.Control
		Me.Label0.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label0.Location = New System.Drawing.Point(12, 44)
		Me.Label0.Name = "Label0"
		Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label0.Size = New System.Drawing.Size(136, 17)
		Me.Label0.TabIndex = 4
		Me.Label0.Text = "Curr to be replaced"
		Me.Check2.BackColor = System.Drawing.SystemColors.Control
		Me.Check2.Checked = True
		Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(183, 134)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(15, 15)
		Me.Check2.TabIndex = 35
		Me.Check2.UseVisualStyleBackColor = False
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(12, 134)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(165, 15)
		Me.Label8.TabIndex = 36
		Me.Label8.Text = "Use P & L C/Account"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(106, 153)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(388, 21)
		Me.DCBItem.TabIndex = 37
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(13, 157)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(87, 15)
		Me.Label4.TabIndex = 38
		Me.Label4.Text = "Account"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(499, 263)
		Me.Controls.Add(Me.DCBItem)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Check2)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command35)
		Me.Controls.Add(Me.DataInizio)
		Me.Controls.Add(Me.Tasso)
		Me.Controls.Add(Me.DCValute0)
		Me.Controls.Add(Me.DCValute1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label25)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "CambiaIsoValuta"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Replacement of Iso Currency"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label4 As System.Windows.Forms.Label
#End Region 
End Class
