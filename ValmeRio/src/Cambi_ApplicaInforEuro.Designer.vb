<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cambi_ApplicaInforEuro
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Option51 As System.Windows.Forms.RadioButton
	Public WithEvents Option50 As System.Windows.Forms.RadioButton
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Command35 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DcProgettoL1 As System.Windows.Forms.ComboBox
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cambi_ApplicaInforEuro))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Option51 = New System.Windows.Forms.RadioButton
        Me.Option50 = New System.Windows.Forms.RadioButton
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Command35 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.DcProgettoL1 = New System.Windows.Forms.ComboBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.DCSede = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Option51
        '
        Me.Option51.BackColor = System.Drawing.SystemColors.Control
        Me.Option51.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option51.Checked = True
        Me.Option51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option51.Location = New System.Drawing.Point(191, 98)
        Me.Option51.Name = "Option51"
        Me.Option51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option51.Size = New System.Drawing.Size(162, 18)
        Me.Option51.TabIndex = 8
        Me.Option51.TabStop = True
        Me.Option51.Text = "Use Report Date"
        Me.Option51.UseVisualStyleBackColor = False
        '
        'Option50
        '
        Me.Option50.BackColor = System.Drawing.SystemColors.Control
        Me.Option50.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option50.Location = New System.Drawing.Point(23, 98)
        Me.Option50.Name = "Option50"
        Me.Option50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option50.Size = New System.Drawing.Size(162, 18)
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
        Me.Check2.Location = New System.Drawing.Point(231, 122)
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
        Me.Command35.Location = New System.Drawing.Point(191, 161)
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
        Me.Command1.Location = New System.Drawing.Point(23, 160)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(161, 65)
        Me.Command1.TabIndex = 1
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 232)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(352, 10)
        Me.ProgressBar1.TabIndex = 4
        Me.ProgressBar1.Visible = False
        '
        'DcProgettoL1
        '
        Me.DcProgettoL1.FormattingEnabled = True
        Me.DcProgettoL1.Location = New System.Drawing.Point(71, 31)
        Me.DcProgettoL1.Name = "DcProgettoL1"
        Me.DcProgettoL1.Size = New System.Drawing.Size(289, 21)
        Me.DcProgettoL1.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(68, 122)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(157, 17)
        Me.Label23.TabIndex = 9
        Me.Label23.Text = "Use Doc. Date"
        Me.Label23.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(5, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Project"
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
        Me.Label25.Text = "Convert To Euro  - InforEuro"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(71, 58)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(214, 21)
        Me.DCSede.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(7, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(66, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Branch"
        '
        'Cambi_ApplicaInforEuro
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(372, 271)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Option51)
        Me.Controls.Add(Me.Option50)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Command35)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DcProgettoL1)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "Cambi_ApplicaInforEuro"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
End Class
