<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TraivaCorrispettivi 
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
	Public WithEvents DCTraiva As System.Windows.Forms.ComboBox
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TraivaCorrispettivi))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command4 = New System.Windows.Forms.Button()
		Me.DCTraiva = New System.Windows.Forms.ComboBox()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(216, 72)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(121, 49)
		Me.Command4.TabIndex = 1
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'DCTraiva
		'
		Me.DCTraiva.FormattingEnabled = True
		Me.DCTraiva.Location = New System.Drawing.Point(16, 40)
		Me.DCTraiva.Name = "DCTraiva"
		Me.DCTraiva.Size = New System.Drawing.Size(321, 21)
		Me.DCTraiva.TabIndex = 0
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-247, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(841, 25)
		Me.Label21.TabIndex = 2
		Me.Label21.Text = "Treatment ""Corrispettivi"""
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'TraivaCorrispettivi
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(346, 126)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.DCTraiva)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "TraivaCorrispettivi"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "VAT Treatment Fees"
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
