<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PreparaFilesExcel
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
	Public WithEvents CmdExp As System.Windows.Forms.Button
	Public WithEvents anno As System.Windows.Forms.TextBox
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents TxtTesto As System.Windows.Forms.TextBox
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PreparaFilesExcel))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdExp = New System.Windows.Forms.Button()
        Me.anno = New System.Windows.Forms.TextBox()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.TxtTesto = New System.Windows.Forms.TextBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdExp
        '
        Me.CmdExp.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdExp.Image = CType(resources.GetObject("CmdExp.Image"), System.Drawing.Image)
        Me.CmdExp.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CmdExp.Location = New System.Drawing.Point(11, 187)
        Me.CmdExp.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdExp.Name = "CmdExp"
        Me.CmdExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExp.Size = New System.Drawing.Size(217, 70)
        Me.CmdExp.TabIndex = 9
        Me.CmdExp.Text = "Export to Excel"
        Me.CmdExp.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdExp.UseVisualStyleBackColor = False
        '
        'anno
        '
        Me.anno.AcceptsReturn = True
        Me.anno.BackColor = System.Drawing.SystemColors.Window
        Me.anno.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.anno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.anno.Location = New System.Drawing.Point(157, 66)
        Me.anno.Margin = New System.Windows.Forms.Padding(4)
        Me.anno.MaxLength = 0
        Me.anno.Name = "anno"
        Me.anno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.anno.Size = New System.Drawing.Size(85, 20)
        Me.anno.TabIndex = 1
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(277, 187)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(217, 70)
        Me.Command4.TabIndex = 4
        Me.Command4.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(13, 170)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(465, 9)
        Me.ProgressBar1.TabIndex = 6
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.TxtTesto)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(11, 89)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(483, 70)
        Me.Frame3.TabIndex = 5
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Create Excel File for the project (choose the first project)"
        '
        'TxtTesto
        '
        Me.TxtTesto.AcceptsReturn = True
        Me.TxtTesto.BackColor = System.Drawing.SystemColors.Window
        Me.TxtTesto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtTesto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtTesto.Location = New System.Drawing.Point(14, 30)
        Me.TxtTesto.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtTesto.MaxLength = 0
        Me.TxtTesto.Name = "TxtTesto"
        Me.TxtTesto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtTesto.Size = New System.Drawing.Size(456, 20)
        Me.TxtTesto.TabIndex = 2
        Me.TxtTesto.Text = "Enter Name"
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(157, 42)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(321, 21)
        Me.DcProgetto.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(11, 44)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(151, 21)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Project"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 67)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(151, 21)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Year to be processed"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-96, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(698, 31)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = "Export to excell"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PreparaFilesExcel
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(507, 265)
        Me.Controls.Add(Me.CmdExp)
        Me.Controls.Add(Me.anno)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "PreparaFilesExcel"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
