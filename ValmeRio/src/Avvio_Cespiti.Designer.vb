<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Avvio_Cespiti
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
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Cespiti))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.Command7 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Stampa5 = New System.Windows.Forms.Button
        Me.Stampa6 = New System.Windows.Forms.Button
        Me.Stampa3 = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Command10 = New System.Windows.Forms.Button
        Me.Command36 = New System.Windows.Forms.Button
        Me.Command35 = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(11, 39)
        Me.SSTab1.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(458, 302)
        Me.SSTab1.TabIndex = 3
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Command7)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Stampa5)
        Me._SSTab1_TabPage0.Controls.Add(Me.Stampa6)
        Me._SSTab1_TabPage0.Controls.Add(Me.Stampa3)
        Me._SSTab1_TabPage0.Controls.Add(Me.ProgressBar1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command10)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command36)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command35)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(450, 276)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Data Management"
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(278, 198)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(161, 70)
        Me.Command7.TabIndex = 22
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(220, 97)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(108, 61)
        Me.Button1.TabIndex = 21
        Me.Button1.Text = "Form Asset Depreciacion"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Stampa5
        '
        Me.Stampa5.BackColor = System.Drawing.SystemColors.Control
        Me.Stampa5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Stampa5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Stampa5.Image = CType(resources.GetObject("Stampa5.Image"), System.Drawing.Image)
        Me.Stampa5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Stampa5.Location = New System.Drawing.Point(4, 97)
        Me.Stampa5.Margin = New System.Windows.Forms.Padding(4)
        Me.Stampa5.Name = "Stampa5"
        Me.Stampa5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Stampa5.Size = New System.Drawing.Size(108, 61)
        Me.Stampa5.TabIndex = 18
        Me.Stampa5.Text = "Assets"
        Me.Stampa5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Stampa5.UseVisualStyleBackColor = False
        '
        'Stampa6
        '
        Me.Stampa6.BackColor = System.Drawing.SystemColors.Control
        Me.Stampa6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Stampa6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Stampa6.Image = CType(resources.GetObject("Stampa6.Image"), System.Drawing.Image)
        Me.Stampa6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Stampa6.Location = New System.Drawing.Point(328, 97)
        Me.Stampa6.Margin = New System.Windows.Forms.Padding(4)
        Me.Stampa6.Name = "Stampa6"
        Me.Stampa6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Stampa6.Size = New System.Drawing.Size(108, 61)
        Me.Stampa6.TabIndex = 19
        Me.Stampa6.Text = "Assets Journal"
        Me.Stampa6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Stampa6.UseVisualStyleBackColor = False
        '
        'Stampa3
        '
        Me.Stampa3.BackColor = System.Drawing.SystemColors.Control
        Me.Stampa3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Stampa3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Stampa3.Image = CType(resources.GetObject("Stampa3.Image"), System.Drawing.Image)
        Me.Stampa3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Stampa3.Location = New System.Drawing.Point(112, 97)
        Me.Stampa3.Margin = New System.Windows.Forms.Padding(4)
        Me.Stampa3.Name = "Stampa3"
        Me.Stampa3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Stampa3.Size = New System.Drawing.Size(108, 61)
        Me.Stampa3.TabIndex = 20
        Me.Stampa3.Text = "Form - Assets"
        Me.Stampa3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Stampa3.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 178)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(418, 12)
        Me.ProgressBar1.TabIndex = 13
        Me.ProgressBar1.Visible = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
        Me.Command10.Location = New System.Drawing.Point(294, 13)
        Me.Command10.Margin = New System.Windows.Forms.Padding(4)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(145, 61)
        Me.Command10.TabIndex = 10
        Me.Command10.Text = "Assets management"
        Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Command36
        '
        Me.Command36.BackColor = System.Drawing.SystemColors.Control
        Me.Command36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command36.Image = CType(resources.GetObject("Command36.Image"), System.Drawing.Image)
        Me.Command36.Location = New System.Drawing.Point(149, 13)
        Me.Command36.Margin = New System.Windows.Forms.Padding(4)
        Me.Command36.Name = "Command36"
        Me.Command36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command36.Size = New System.Drawing.Size(145, 61)
        Me.Command36.TabIndex = 11
        Me.Command36.Text = "Purchase procedures"
        Me.Command36.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command36.UseVisualStyleBackColor = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.Location = New System.Drawing.Point(4, 13)
        Me.Command35.Margin = New System.Windows.Forms.Padding(4)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(145, 61)
        Me.Command35.TabIndex = 12
        Me.Command35.Text = "Operational cond."
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-255, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(981, 31)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Assets management"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Avvio_Cespiti
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(473, 348)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Avvio_Cespiti"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Command36 As System.Windows.Forms.Button
    Public WithEvents Command35 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Stampa5 As System.Windows.Forms.Button
    Public WithEvents Stampa6 As System.Windows.Forms.Button
    Public WithEvents Stampa3 As System.Windows.Forms.Button
#End Region
End Class
