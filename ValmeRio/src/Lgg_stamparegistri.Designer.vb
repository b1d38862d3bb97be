<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lgg_stamparegistri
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
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents DataInizio1 As System.Windows.Forms.TextBox
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents DataInizio0 As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Lgg_stamparegistri))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Frame5 = New System.Windows.Forms.GroupBox()
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.DataInizio1 = New System.Windows.Forms.TextBox()
		Me.DataFine = New System.Windows.Forms.TextBox()
		Me.DataInizio0 = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame5.SuspendLayout()
		Me.SuspendLayout()
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(6, 226)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(190, 71)
		Me.Command1.TabIndex = 6
		Me.Command1.Text = "Reset Counters"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ToolTip1.SetToolTip(Me.Command1, "Azzera soltanto i Contatori ed i riporti. I numeri progressivi già assegnati sara" &
				"nno sostituiti!!!")
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(196, 225)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(190, 71)
		Me.Command4.TabIndex = 13
		Me.Command4.TabStop = False
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Frame5
		'
		Me.Frame5.BackColor = System.Drawing.SystemColors.Control
		Me.Frame5.Controls.Add(Me.Check1)
		Me.Frame5.Controls.Add(Me.Command6)
		Me.Frame5.Controls.Add(Me.Command2)
		Me.Frame5.Controls.Add(Me.DataInizio1)
		Me.Frame5.Controls.Add(Me.DataFine)
		Me.Frame5.Controls.Add(Me.DataInizio0)
		Me.Frame5.Controls.Add(Me.Label1)
		Me.Frame5.Controls.Add(Me.Label2)
		Me.Frame5.Controls.Add(Me.Label3)
		Me.Frame5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame5.Location = New System.Drawing.Point(3, 39)
		Me.Frame5.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame5.Name = "Frame5"
		Me.Frame5.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame5.Size = New System.Drawing.Size(383, 178)
		Me.Frame5.TabIndex = 7
		Me.Frame5.TabStop = False
		Me.Frame5.Text = "Print period"
		'
		'Check1
		'
		Me.Check1.BackColor = System.Drawing.SystemColors.Control
		Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.Location = New System.Drawing.Point(350, 52)
		Me.Check1.Margin = New System.Windows.Forms.Padding(4)
		Me.Check1.Name = "Check1"
		Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check1.Size = New System.Drawing.Size(15, 15)
		Me.Check1.TabIndex = 2
		Me.Check1.UseVisualStyleBackColor = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command6.Location = New System.Drawing.Point(10, 89)
		Me.Command6.Margin = New System.Windows.Forms.Padding(4)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(181, 73)
		Me.Command6.TabIndex = 2
		Me.Command6.Text = "Processes and prints"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(192, 89)
		Me.Command2.Margin = New System.Windows.Forms.Padding(4)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(181, 73)
		Me.Command2.TabIndex = 9
		Me.Command2.Text = "Reprint"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		'
		'DataInizio1
		'
		Me.DataInizio1.AcceptsReturn = True
		Me.DataInizio1.BackColor = System.Drawing.SystemColors.Window
		Me.DataInizio1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio1.Location = New System.Drawing.Point(11, 49)
		Me.DataInizio1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataInizio1.MaxLength = 0
		Me.DataInizio1.Name = "DataInizio1"
		Me.DataInizio1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio1.Size = New System.Drawing.Size(74, 20)
		Me.DataInizio1.TabIndex = 0
		Me.DataInizio1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'DataFine
		'
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.SystemColors.Window
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(107, 49)
		Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(74, 20)
		Me.DataFine.TabIndex = 1
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'DataInizio0
		'
		Me.DataInizio0.AcceptsReturn = True
		Me.DataInizio0.BackColor = System.Drawing.Color.Red
		Me.DataInizio0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio0.Enabled = False
		Me.DataInizio0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio0.Location = New System.Drawing.Point(226, 17)
		Me.DataInizio0.Margin = New System.Windows.Forms.Padding(4)
		Me.DataInizio0.MaxLength = 0
		Me.DataInizio0.Name = "DataInizio0"
		Me.DataInizio0.ReadOnly = True
		Me.DataInizio0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio0.Size = New System.Drawing.Size(139, 20)
		Me.DataInizio0.TabIndex = 8
		Me.DataInizio0.TabStop = False
		Me.DataInizio0.Visible = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(190, 52)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(151, 15)
		Me.Label1.TabIndex = 12
		Me.Label1.Text = "Print definitive"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(107, 30)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(44, 21)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "To"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(11, 30)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(55, 21)
		Me.Label3.TabIndex = 10
		Me.Label3.Text = "From"
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(3, 304)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(383, 10)
		Me.ProgressBar1.TabIndex = 5
		Me.ProgressBar1.Visible = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-108, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(611, 31)
		Me.Label21.TabIndex = 4
		Me.Label21.Text = "Print Bookkeeping Journal"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Lgg_stamparegistri
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(394, 327)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Frame5)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(21, 40)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "Lgg_stamparegistri"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame5.ResumeLayout(False)
		Me.Frame5.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
