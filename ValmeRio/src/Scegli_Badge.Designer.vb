<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Scegli_Badge
    Inherits System.Windows.Forms.Form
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
	Public WithEvents TestoBadge As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents DCContatti As System.Windows.Forms.ComboBox
    Public WithEvents Label21 As Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Scegli_Badge))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TestoBadge = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.DCContatti = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TestoBadge
        '
        Me.TestoBadge.AcceptsReturn = True
        Me.TestoBadge.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TestoBadge.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TestoBadge.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TestoBadge.Location = New System.Drawing.Point(8, 64)
        Me.TestoBadge.MaxLength = 0
        Me.TestoBadge.Name = "TestoBadge"
        Me.TestoBadge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TestoBadge.Size = New System.Drawing.Size(177, 20)
        Me.TestoBadge.TabIndex = 3
        Me.TestoBadge.TabStop = False
        Me.TestoBadge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(240, 88)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(129, 57)
        Me.Command4.TabIndex = 2
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'DCContatti
        '
        Me.DCContatti.FormattingEnabled = True
        Me.DCContatti.Location = New System.Drawing.Point(8, 40)
        Me.DCContatti.Name = "DCContatti"
        Me.DCContatti.Size = New System.Drawing.Size(361, 21)
        Me.DCContatti.TabIndex = 0
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-5, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(389, 29)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Select BADGE"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Scegli_Badge
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(379, 149)
        Me.Controls.Add(Me.TestoBadge)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.DCContatti)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "Scegli_Badge"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
