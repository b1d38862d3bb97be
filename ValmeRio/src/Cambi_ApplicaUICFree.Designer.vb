<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cambi_ApplicaUICFree

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents Option51 As System.Windows.Forms.RadioButton
    Public WithEvents Option50 As System.Windows.Forms.RadioButton
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Command35 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cambi_ApplicaUICFree))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Option51 = New System.Windows.Forms.RadioButton()
        Me.Option50 = New System.Windows.Forms.RadioButton()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Option51
        '
        Me.Option51.BackColor = System.Drawing.SystemColors.Control
        Me.Option51.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option51.Location = New System.Drawing.Point(194, 63)
        Me.Option51.Name = "Option51"
        Me.Option51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option51.Size = New System.Drawing.Size(161, 18)
        Me.Option51.TabIndex = 8
        Me.Option51.Text = "Use Report Date"
        Me.Option51.UseVisualStyleBackColor = False
        '
        'Option50
        '
        Me.Option50.BackColor = System.Drawing.SystemColors.Control
        Me.Option50.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option50.Checked = True
        Me.Option50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option50.Location = New System.Drawing.Point(17, 63)
        Me.Option50.Name = "Option50"
        Me.Option50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option50.Size = New System.Drawing.Size(161, 18)
        Me.Option50.TabIndex = 7
        Me.Option50.TabStop = True
        Me.Option50.Text = "Use Summary Date"
        Me.Option50.UseVisualStyleBackColor = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(324, 183)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(17, 17)
        Me.Check2.TabIndex = 6
        Me.Check2.UseVisualStyleBackColor = False
        Me.Check2.Visible = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.Location = New System.Drawing.Point(190, 116)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(161, 65)
        Me.Command35.TabIndex = 3
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(22, 115)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(161, 65)
        Me.Command1.TabIndex = 1
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 205)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(352, 10)
        Me.ProgressBar1.TabIndex = 4
        Me.ProgressBar1.Visible = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(175, 183)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(157, 17)
        Me.Label23.TabIndex = 9
        Me.Label23.Text = "Use Doc. Date"
        Me.Label23.Visible = False
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-58, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(489, 28)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Convert To Euro  - UIC"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cambi_ApplicaUICFree
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(372, 234)
        Me.Controls.Add(Me.Option51)
        Me.Controls.Add(Me.Option50)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Command35)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "Cambi_ApplicaUICFree"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
