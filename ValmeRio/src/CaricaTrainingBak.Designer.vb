<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaricaTrainingBak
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
	Public WithEvents nomeFileMdb As System.Windows.Forms.TextBox
	Public WithEvents nomeFileExe As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Nome_Azienda As System.Windows.Forms.TextBox
	Public WithEvents lblStep4 As System.Windows.Forms.Label
	Public WithEvents lblStep3 As System.Windows.Forms.Label
	Public WithEvents fraStep3 As System.Windows.Forms.GroupBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents lblSteps As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CaricaTrainingBak))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.nomeFileMdb = New System.Windows.Forms.TextBox
        Me.nomeFileExe = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraStep3 = New System.Windows.Forms.GroupBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Nome_Azienda = New System.Windows.Forms.TextBox
        Me.lblStep4 = New System.Windows.Forms.Label
        Me.lblStep3 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.lblSteps = New System.Windows.Forms.Label
        Me.fraStep3.SuspendLayout()
        Me.SuspendLayout()
        '
        'nomeFileMdb
        '
        Me.nomeFileMdb.AcceptsReturn = True
        Me.nomeFileMdb.BackColor = System.Drawing.Color.Red
        Me.nomeFileMdb.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.nomeFileMdb.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nomeFileMdb.Location = New System.Drawing.Point(73, 107)
        Me.nomeFileMdb.MaxLength = 0
        Me.nomeFileMdb.Name = "nomeFileMdb"
        Me.nomeFileMdb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nomeFileMdb.Size = New System.Drawing.Size(65, 22)
        Me.nomeFileMdb.TabIndex = 9
        Me.nomeFileMdb.Visible = False
        '
        'nomeFileExe
        '
        Me.nomeFileExe.AcceptsReturn = True
        Me.nomeFileExe.BackColor = System.Drawing.Color.Red
        Me.nomeFileExe.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.nomeFileExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nomeFileExe.Location = New System.Drawing.Point(300, 107)
        Me.nomeFileExe.MaxLength = 0
        Me.nomeFileExe.Name = "nomeFileExe"
        Me.nomeFileExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.nomeFileExe.Size = New System.Drawing.Size(65, 22)
        Me.nomeFileExe.TabIndex = 7
        Me.nomeFileExe.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
        Me.cmdCancel.Location = New System.Drawing.Point(192, 165)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(161, 57)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Enabled = False
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.Location = New System.Drawing.Point(28, 165)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(161, 57)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraStep3
        '
        Me.fraStep3.BackColor = System.Drawing.SystemColors.Control
        Me.fraStep3.Controls.Add(Me.Check1)
        Me.fraStep3.Controls.Add(Me.Nome_Azienda)
        Me.fraStep3.Controls.Add(Me.lblStep4)
        Me.fraStep3.Controls.Add(Me.lblStep3)
        Me.fraStep3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.fraStep3.Location = New System.Drawing.Point(12, 12)
        Me.fraStep3.Name = "fraStep3"
        Me.fraStep3.Padding = New System.Windows.Forms.Padding(0)
        Me.fraStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStep3.Size = New System.Drawing.Size(369, 89)
        Me.fraStep3.TabIndex = 3
        Me.fraStep3.TabStop = False
        Me.fraStep3.Text = "Sql Server"
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(109, 21)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(17, 17)
        Me.Check1.TabIndex = 10
        Me.Check1.UseVisualStyleBackColor = False
        '
        'Nome_Azienda
        '
        Me.Nome_Azienda.AcceptsReturn = True
        Me.Nome_Azienda.AcceptsTab = True
        Me.Nome_Azienda.BackColor = System.Drawing.SystemColors.Window
        Me.Nome_Azienda.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nome_Azienda.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nome_Azienda.Location = New System.Drawing.Point(109, 48)
        Me.Nome_Azienda.MaxLength = 0
        Me.Nome_Azienda.Name = "Nome_Azienda"
        Me.Nome_Azienda.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nome_Azienda.Size = New System.Drawing.Size(244, 22)
        Me.Nome_Azienda.TabIndex = 0
        Me.Nome_Azienda.Text = "Training"
        '
        'lblStep4
        '
        Me.lblStep4.AutoSize = True
        Me.lblStep4.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblStep4.Location = New System.Drawing.Point(8, 21)
        Me.lblStep4.Name = "lblStep4"
        Me.lblStep4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep4.Size = New System.Drawing.Size(64, 17)
        Me.lblStep4.TabIndex = 11
        Me.lblStep4.Text = "Sql 2005"
        '
        'lblStep3
        '
        Me.lblStep3.AutoSize = True
        Me.lblStep3.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblStep3.Location = New System.Drawing.Point(3, 48)
        Me.lblStep3.Name = "lblStep3"
        Me.lblStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep3.Size = New System.Drawing.Size(100, 17)
        Me.lblStep3.TabIndex = 6
        Me.lblStep3.Text = "Nome Azienda"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 151)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(367, 10)
        Me.ProgressBar1.TabIndex = 4
        '
        'lblSteps
        '
        Me.lblSteps.AutoSize = True
        Me.lblSteps.BackColor = System.Drawing.SystemColors.Control
        Me.lblSteps.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSteps.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblSteps.Location = New System.Drawing.Point(166, 131)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSteps.Size = New System.Drawing.Size(79, 17)
        Me.lblSteps.TabIndex = 8
        Me.lblSteps.Text = "In Attesa...."
        Me.lblSteps.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CaricaTrainingBak
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(391, 234)
        Me.ControlBox = False
        Me.Controls.Add(Me.nomeFileMdb)
        Me.Controls.Add(Me.nomeFileExe)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraStep3)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblSteps)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(190, 114)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CaricaTrainingBak"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Creazione DataBase per NPW"
        Me.fraStep3.ResumeLayout(False)
        Me.fraStep3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
