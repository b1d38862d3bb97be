<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_Synchro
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
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Combo3 As System.Windows.Forms.ComboBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Synchro))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ComboLingua = New System.Windows.Forms.ComboBox()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.Combo3 = New System.Windows.Forms.ComboBox()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 3)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(62, 21)
		Me.ComboLingua.TabIndex = 8
		Me.ComboLingua.Text = "IT"
		Me.ComboLingua.Visible = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(7, 80)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(222, 70)
		Me.Command2.TabIndex = 7
		Me.Command2.Text = "E-mail DataBase"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.Location = New System.Drawing.Point(7, 160)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(222, 70)
		Me.Command6.TabIndex = 6
		Me.Command6.Text = "Import"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Command9
		'
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.Location = New System.Drawing.Point(236, 80)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(222, 70)
		Me.Command9.TabIndex = 5
		Me.Command9.Text = "Import Exchange Rates"
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command9.UseVisualStyleBackColor = False
		'
		'Combo3
		'
		Me.Combo3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo3.Location = New System.Drawing.Point(80, 40)
		Me.Combo3.Name = "Combo3"
		Me.Combo3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo3.Size = New System.Drawing.Size(222, 21)
		Me.Combo3.TabIndex = 3
		Me.Combo3.TabStop = False
		Me.Combo3.Text = "Seleziona"
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(236, 160)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(222, 70)
		Me.Command7.TabIndex = 1
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(10, 240)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(452, 12)
		Me.ProgressBar1.TabIndex = 2
		Me.ProgressBar1.Visible = False
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(0, 43)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(92, 22)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "DataBase"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-384, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1232, 32)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Synchro"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Avvio_Synchro
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(463, 265)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Command6)
		Me.Controls.Add(Me.Command9)
		Me.Controls.Add(Me.Combo3)
		Me.Controls.Add(Me.Command7)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(5, 29)
		Me.MaximizeBox = False
		Me.Name = "Avvio_Synchro"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Prireno Synchro Loco"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
