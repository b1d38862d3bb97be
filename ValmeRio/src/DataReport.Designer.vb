<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataReport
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
	Public WithEvents Datainizio As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataReport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Datainizio = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.DatainiziotransEtichetta = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Datainizio
        '
        Me.Datainizio.AcceptsReturn = True
        Me.Datainizio.BackColor = System.Drawing.Color.White
        Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datainizio.Location = New System.Drawing.Point(148, 13)
        Me.Datainizio.MaxLength = 0
        Me.Datainizio.Name = "Datainizio"
        Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datainizio.Size = New System.Drawing.Size(98, 20)
        Me.Datainizio.TabIndex = 0
        Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(192, 56)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(121, 57)
        Me.Command4.TabIndex = 1
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'DatainiziotransEtichetta
        '
        Me.DatainiziotransEtichetta.AutoSize = True
        Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.Navy
        Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(75, 17)
        Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
        Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(65, 13)
        Me.DatainiziotransEtichetta.TabIndex = 2
        Me.DatainiziotransEtichetta.Text = "Report Date"
        '
        'DataReport
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(321, 121)
        Me.Controls.Add(Me.Datainizio)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.DatainiziotransEtichetta)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "DataReport"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
