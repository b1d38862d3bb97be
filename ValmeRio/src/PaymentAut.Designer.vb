<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PaymentAut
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
	Public WithEvents Command21 As System.Windows.Forms.Button
	Public WithEvents Tasso As System.Windows.Forms.TextBox
	Public WithEvents DataEmissione As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PaymentAut))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command21 = New System.Windows.Forms.Button
		Me.Tasso = New System.Windows.Forms.TextBox
		Me.DataEmissione = New System.Windows.Forms.TextBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.DCValute = New System.Windows.Forms.ComboBox
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'Command21
		'
		Me.Command21.BackColor = System.Drawing.SystemColors.Control
		Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command21.Image = CType(resources.GetObject("Command21.Image"), System.Drawing.Image)
		Me.Command21.Location = New System.Drawing.Point(136, 128)
		Me.Command21.Name = "Command21"
		Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command21.Size = New System.Drawing.Size(105, 49)
		Me.Command21.TabIndex = 8
		Me.Command21.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command21.UseVisualStyleBackColor = False
		'
		'Tasso
		'
		Me.Tasso.AcceptsReturn = True
		Me.Tasso.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Tasso.Location = New System.Drawing.Point(264, 66)
		Me.Tasso.MaxLength = 0
		Me.Tasso.Name = "Tasso"
		Me.Tasso.ReadOnly = True
		Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Tasso.Size = New System.Drawing.Size(73, 20)
		Me.Tasso.TabIndex = 7
		Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataEmissione
		'
		Me.DataEmissione.AcceptsReturn = True
		Me.DataEmissione.BackColor = System.Drawing.Color.White
		Me.DataEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataEmissione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataEmissione.Location = New System.Drawing.Point(88, 40)
		Me.DataEmissione.MaxLength = 0
		Me.DataEmissione.Name = "DataEmissione"
		Me.DataEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataEmissione.Size = New System.Drawing.Size(73, 20)
		Me.DataEmissione.TabIndex = 0
		Me.DataEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(248, 128)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(105, 49)
		Me.Command4.TabIndex = 2
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'DCValute
		'
		Me.DCValute.FormattingEnabled = True
		Me.DCValute.Location = New System.Drawing.Point(88, 65)
		Me.DCValute.Name = "DCValute"
		Me.DCValute.Size = New System.Drawing.Size(73, 21)
		Me.DCValute.TabIndex = 1
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label2.Location = New System.Drawing.Point(168, 67)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(89, 17)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "Exchange Rate"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(128, 128, 255)
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-24, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(409, 29)
		Me.Label21.TabIndex = 5
		Me.Label21.Text = "Payment Authorisation"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label1.Location = New System.Drawing.Point(16, 40)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(65, 17)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "Date"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label4.Location = New System.Drawing.Point(16, 67)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(65, 17)
		Me.Label4.TabIndex = 3
		Me.Label4.Text = "Currency"
		'
		'PaymentAut
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(361, 187)
		Me.Controls.Add(Command21)
		Me.Controls.Add(Tasso)
		Me.Controls.Add(DataEmissione)
		Me.Controls.Add(Command4)
		Me.Controls.Add(DCValute)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label21)
		Me.Controls.Add(Label1)
		Me.Controls.Add(Label4)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "PaymentAut"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
