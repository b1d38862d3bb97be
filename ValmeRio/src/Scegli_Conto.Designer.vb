Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Scegli_Conto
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
	Public WithEvents N_Conto As System.Windows.Forms.TextBox
	Public WithEvents NomeTabella As System.Windows.Forms.TextBox
	Public WithEvents N_riga As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Scegli_Conto))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command1 = New System.Windows.Forms.Button
		Me.N_Conto = New System.Windows.Forms.TextBox
		Me.NomeTabella = New System.Windows.Forms.TextBox
		Me.N_riga = New System.Windows.Forms.TextBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(136, 88)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(145, 57)
		Me.Command1.TabIndex = 6
		Me.Command1.Text = "Chart of Accounts"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		Me.N_Conto.AcceptsReturn = True
		Me.N_Conto.BackColor = System.Drawing.Color.Red
		Me.N_Conto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.N_Conto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.N_Conto.Location = New System.Drawing.Point(8, 128)
		Me.N_Conto.MaxLength = 0
		Me.N_Conto.Name = "N_Conto"
		Me.N_Conto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.N_Conto.Size = New System.Drawing.Size(73, 20)
		Me.N_Conto.TabIndex = 5
		Me.N_Conto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.N_Conto.Visible = False
		Me.NomeTabella.AcceptsReturn = True
		Me.NomeTabella.BackColor = System.Drawing.Color.Red
		Me.NomeTabella.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NomeTabella.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NomeTabella.Location = New System.Drawing.Point(-48, 104)
		Me.NomeTabella.MaxLength = 0
		Me.NomeTabella.Name = "NomeTabella"
		Me.NomeTabella.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NomeTabella.Size = New System.Drawing.Size(177, 20)
		Me.NomeTabella.TabIndex = 4
		Me.NomeTabella.Visible = False
		Me.N_riga.AcceptsReturn = True
		Me.N_riga.BackColor = System.Drawing.Color.Red
		Me.N_riga.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.N_riga.ForeColor = System.Drawing.SystemColors.WindowText
		Me.N_riga.Location = New System.Drawing.Point(8, 80)
		Me.N_riga.MaxLength = 0
		Me.N_riga.Name = "N_riga"
		Me.N_riga.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.N_riga.Size = New System.Drawing.Size(25, 20)
		Me.N_riga.TabIndex = 3
		Me.N_riga.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.N_riga.Visible = False
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(288, 88)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(145, 57)
		Me.Command4.TabIndex = 2
		Me.Command4.TabStop = False
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(8, 48)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(425, 21)
		Me.DCBItem.TabIndex = 0
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label2.Location = New System.Drawing.Point(8, 32)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(425, 16)
		Me.Label2.TabIndex = 7
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(128, 128, 255)
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-76, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(593, 29)
		Me.Label21.TabIndex = 1
		Me.Label21.Text = "Select Account"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(440, 160)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.N_Conto)
		Me.Controls.Add(Me.NomeTabella)
		Me.Controls.Add(Me.N_riga)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.DCBItem)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "Scegli_Conto"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
