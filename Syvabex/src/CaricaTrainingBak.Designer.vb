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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents _lblStep3_1 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_0 As System.Windows.Forms.Label
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents lblVersion As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CaricaTrainingBak))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.TXTServer = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Nome = New System.Windows.Forms.TextBox
		Me._lblStep3_1 = New System.Windows.Forms.Label
		Me._lblStep3_0 = New System.Windows.Forms.Label
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.lblVersion = New System.Windows.Forms.Label
		Me.newDatabase = New System.Windows.Forms.TextBox
		Me._lblStep3_6 = New System.Windows.Forms.Label
		Me.Command7 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'TXTServer
		'
		Me.TXTServer.AcceptsReturn = True
		Me.TXTServer.BackColor = System.Drawing.SystemColors.Info
		Me.TXTServer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TXTServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TXTServer.Location = New System.Drawing.Point(104, 16)
		Me.TXTServer.MaxLength = 0
		Me.TXTServer.Name = "TXTServer"
		Me.TXTServer.ReadOnly = True
		Me.TXTServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TXTServer.Size = New System.Drawing.Size(257, 20)
		Me.TXTServer.TabIndex = 29
		Me.ToolTip1.SetToolTip(Me.TXTServer, "Nome del Server - Consultare l'amministratore di rete e del Server SQL")
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdOK.Enabled = False
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
		Me.cmdOK.Location = New System.Drawing.Point(18, 111)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(161, 57)
		Me.cmdOK.TabIndex = 3
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'Nome
		'
		Me.Nome.AcceptsReturn = True
		Me.Nome.BackColor = System.Drawing.SystemColors.Window
		Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome.Location = New System.Drawing.Point(104, 41)
		Me.Nome.MaxLength = 0
		Me.Nome.Name = "Nome"
		Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome.Size = New System.Drawing.Size(257, 20)
		Me.Nome.TabIndex = 1
		Me.Nome.Text = "Training"
		'
		'_lblStep3_1
		'
		Me._lblStep3_1.AutoSize = True
		Me._lblStep3_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_1.Location = New System.Drawing.Point(16, 45)
		Me._lblStep3_1.Name = "_lblStep3_1"
		Me._lblStep3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_1.Size = New System.Drawing.Size(76, 13)
		Me._lblStep3_1.TabIndex = 13
		Me._lblStep3_1.Text = "Company Name"
		'
		'_lblStep3_0
		'
		Me._lblStep3_0.AutoSize = True
		Me._lblStep3_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_0.Location = New System.Drawing.Point(16, 68)
		Me._lblStep3_0.Name = "_lblStep3_0"
		Me._lblStep3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_0.Size = New System.Drawing.Size(85, 13)
		Me._lblStep3_0.TabIndex = 10
		Me._lblStep3_0.Text = "New Database:"
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblVersion.Location = New System.Drawing.Point(16, 171)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(115, 15)
		Me.lblVersion.TabIndex = 15
		Me.lblVersion.Text = "Versione 8.01.0001"
		'
		'newDatabase
		'
		Me.newDatabase.AcceptsReturn = True
		Me.newDatabase.BackColor = System.Drawing.SystemColors.Info
		Me.newDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.newDatabase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.newDatabase.Location = New System.Drawing.Point(104, 64)
		Me.newDatabase.MaxLength = 0
		Me.newDatabase.Name = "newDatabase"
		Me.newDatabase.ReadOnly = True
		Me.newDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.newDatabase.Size = New System.Drawing.Size(257, 20)
		Me.newDatabase.TabIndex = 2
		Me.newDatabase.Text = "Test"
		'
		'_lblStep3_6
		'
		Me._lblStep3_6.AutoSize = True
		Me._lblStep3_6.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_6.Location = New System.Drawing.Point(16, 16)
		Me._lblStep3_6.Name = "_lblStep3_6"
		Me._lblStep3_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_6.Size = New System.Drawing.Size(41, 13)
		Me._lblStep3_6.TabIndex = 6
		Me._lblStep3_6.Text = "Server:"
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(185, 111)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(169, 57)
		Me.Command7.TabIndex = 30
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		'
		'CaricaTrainingBak
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(377, 202)
		Me.ControlBox = False
		Me.Controls.Add(Me.Command7)
		Me.Controls.Add(Me.TXTServer)
		Me.Controls.Add(Me.newDatabase)
		Me.Controls.Add(Me.Nome)
		Me.Controls.Add(Me._lblStep3_0)
		Me.Controls.Add(Me._lblStep3_1)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me._lblStep3_6)
		Me.Controls.Add(Me.lblVersion)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CaricaTrainingBak"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Database creation for NPW"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Nome As System.Windows.Forms.TextBox
	Public WithEvents newDatabase As System.Windows.Forms.TextBox
	Public WithEvents TXTServer As System.Windows.Forms.TextBox
	Public WithEvents _lblStep3_6 As System.Windows.Forms.Label
    Public WithEvents Command7 As System.Windows.Forms.Button
#End Region 
End Class
