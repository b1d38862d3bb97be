<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRegistraAziendeNeiDns
#Region "Windows Form Designer generated code "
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ConnLocale As System.Windows.Forms.TextBox
	Public WithEvents ConnRemota As System.Windows.Forms.TextBox
	Public WithEvents txtDatabase As System.Windows.Forms.ComboBox
	Public WithEvents ServerLocale As System.Windows.Forms.TextBox
	Public WithEvents TxtServer As System.Windows.Forms.TextBox
	Public WithEvents Nome_Odbc As System.Windows.Forms.TextBox
	Public WithEvents Nome_Az As System.Windows.Forms.TextBox
	Public WithEvents CboDrivers As System.Windows.Forms.TextBox
	Public WithEvents lblStep3_10 As System.Windows.Forms.Label
	Public WithEvents lblStep3_9 As System.Windows.Forms.Label
	Public WithEvents lblStep3_1 As System.Windows.Forms.Label
	Public WithEvents lblStep3_6 As System.Windows.Forms.Label
	Public WithEvents lblStep3_5 As System.Windows.Forms.Label
	Public WithEvents lblStep3_4 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_0 As System.Windows.Forms.Label
	Public WithEvents lblStep3_7 As System.Windows.Forms.Label
	Public WithEvents _fraStep3_0 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRegistraAziendeNeiDns))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ConnLocale = New System.Windows.Forms.TextBox
		Me.ConnRemota = New System.Windows.Forms.TextBox
		Me.ServerLocale = New System.Windows.Forms.TextBox
		Me.TxtServer = New System.Windows.Forms.TextBox
		Me.Nome_Odbc = New System.Windows.Forms.TextBox
		Me.CboDrivers = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me._fraStep3_0 = New System.Windows.Forms.GroupBox
		Me.txtDatabase = New System.Windows.Forms.ComboBox
		Me.Nome_Az = New System.Windows.Forms.TextBox
		Me.lblStep3_10 = New System.Windows.Forms.Label
		Me.lblStep3_9 = New System.Windows.Forms.Label
		Me.lblStep3_1 = New System.Windows.Forms.Label
		Me.lblStep3_6 = New System.Windows.Forms.Label
		Me.lblStep3_5 = New System.Windows.Forms.Label
		Me.lblStep3_4 = New System.Windows.Forms.Label
		Me._lblStep3_0 = New System.Windows.Forms.Label
		Me.lblStep3_7 = New System.Windows.Forms.Label
		Me._fraStep3_0.SuspendLayout()
		Me.SuspendLayout()
		Me.ConnLocale.AcceptsReturn = True
		Me.ConnLocale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ConnLocale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ConnLocale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ConnLocale.Location = New System.Drawing.Point(74, 168)
		Me.ConnLocale.Margin = New System.Windows.Forms.Padding(2)
		Me.ConnLocale.MaxLength = 0
		Me.ConnLocale.Name = "ConnLocale"
		Me.ConnLocale.ReadOnly = True
		Me.ConnLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConnLocale.Size = New System.Drawing.Size(368, 20)
		Me.ConnLocale.TabIndex = 21
		Me.ConnLocale.TabStop = False
		Me.ToolTip1.SetToolTip(Me.ConnLocale, "Se non è il Db principale evita ""Npw_server"" che è utilizzato di default")
		Me.ConnRemota.AcceptsReturn = True
		Me.ConnRemota.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ConnRemota.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ConnRemota.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ConnRemota.Location = New System.Drawing.Point(74, 147)
		Me.ConnRemota.Margin = New System.Windows.Forms.Padding(2)
		Me.ConnRemota.MaxLength = 0
		Me.ConnRemota.Name = "ConnRemota"
		Me.ConnRemota.ReadOnly = True
		Me.ConnRemota.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConnRemota.Size = New System.Drawing.Size(368, 20)
		Me.ConnRemota.TabIndex = 19
		Me.ConnRemota.TabStop = False
		Me.ToolTip1.SetToolTip(Me.ConnRemota, "Se non è il Db principale evita ""Npw_server"" che è utilizzato di default")
		Me.ServerLocale.AcceptsReturn = True
		Me.ServerLocale.BackColor = System.Drawing.SystemColors.Window
		Me.ServerLocale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ServerLocale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ServerLocale.Location = New System.Drawing.Point(93, 126)
		Me.ServerLocale.Margin = New System.Windows.Forms.Padding(2)
		Me.ServerLocale.MaxLength = 0
		Me.ServerLocale.Name = "ServerLocale"
		Me.ServerLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ServerLocale.Size = New System.Drawing.Size(230, 20)
		Me.ServerLocale.TabIndex = 4
		Me.ToolTip1.SetToolTip(Me.ServerLocale, "Nome del Server - Consultare l'amministratore di rete e del Server SQL")
		Me.TxtServer.BackColor = System.Drawing.SystemColors.Window
		Me.TxtServer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtServer.Location = New System.Drawing.Point(93, 40)
		Me.TxtServer.Margin = New System.Windows.Forms.Padding(2)
		Me.TxtServer.MaxLength = 0
		Me.TxtServer.Name = "TxtServer"
		Me.TxtServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtServer.Size = New System.Drawing.Size(230, 20)
		Me.TxtServer.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.TxtServer, "Nome del Server - Consultare l'amministratore di rete e del Server SQL")
		Me.Nome_Odbc.AcceptsReturn = True
		Me.Nome_Odbc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Nome_Odbc.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome_Odbc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome_Odbc.Location = New System.Drawing.Point(93, 84)
		Me.Nome_Odbc.Margin = New System.Windows.Forms.Padding(2)
		Me.Nome_Odbc.MaxLength = 0
		Me.Nome_Odbc.Name = "Nome_Odbc"
		Me.Nome_Odbc.ReadOnly = True
		Me.Nome_Odbc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome_Odbc.Size = New System.Drawing.Size(230, 20)
		Me.Nome_Odbc.TabIndex = 7
		Me.Nome_Odbc.TabStop = False
		Me.Nome_Odbc.Text = "Npw_server"
		Me.ToolTip1.SetToolTip(Me.Nome_Odbc, "Se non è il Db principale evita ""Npw_server"" che è utilizzato di default")
		Me.CboDrivers.AcceptsReturn = True
		Me.CboDrivers.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.CboDrivers.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.CboDrivers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CboDrivers.Location = New System.Drawing.Point(93, 19)
		Me.CboDrivers.Margin = New System.Windows.Forms.Padding(2)
		Me.CboDrivers.MaxLength = 0
		Me.CboDrivers.Name = "CboDrivers"
		Me.CboDrivers.ReadOnly = True
		Me.CboDrivers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CboDrivers.Size = New System.Drawing.Size(230, 20)
		Me.CboDrivers.TabIndex = 6
		Me.CboDrivers.TabStop = False
		Me.CboDrivers.Text = "SQL Server"
		Me.ToolTip1.SetToolTip(Me.CboDrivers, "Consultare l'amministratore del Server SQL")
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
		Me.cmdCancel.Location = New System.Drawing.Point(70, 227)
		Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(157, 53)
		Me.cmdCancel.TabIndex = 0
		Me.cmdCancel.TabStop = False
		Me.cmdCancel.Text = "Registra le aziende"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(226, 227)
		Me.Command1.Margin = New System.Windows.Forms.Padding(2)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(157, 53)
		Me.Command1.TabIndex = 23
		Me.Command1.TabStop = False
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me._fraStep3_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraStep3_0.Controls.Add(Me.ConnLocale)
		Me._fraStep3_0.Controls.Add(Me.ConnRemota)
		Me._fraStep3_0.Controls.Add(Me.txtDatabase)
		Me._fraStep3_0.Controls.Add(Me.ServerLocale)
		Me._fraStep3_0.Controls.Add(Me.TxtServer)
		Me._fraStep3_0.Controls.Add(Me.Nome_Odbc)
		Me._fraStep3_0.Controls.Add(Me.Nome_Az)
		Me._fraStep3_0.Controls.Add(Me.CboDrivers)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_10)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_9)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_1)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_6)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_5)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_4)
		Me._fraStep3_0.Controls.Add(Me._lblStep3_0)
		Me._fraStep3_0.Controls.Add(Me.lblStep3_7)
		Me._fraStep3_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._fraStep3_0.Location = New System.Drawing.Point(4, 6)
		Me._fraStep3_0.Margin = New System.Windows.Forms.Padding(2)
		Me._fraStep3_0.Name = "_fraStep3_0"
		Me._fraStep3_0.Padding = New System.Windows.Forms.Padding(0)
		Me._fraStep3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraStep3_0.Size = New System.Drawing.Size(445, 200)
		Me._fraStep3_0.TabIndex = 1
		Me._fraStep3_0.TabStop = False
		Me._fraStep3_0.Text = "Sql Server"
		Me.txtDatabase.BackColor = System.Drawing.SystemColors.Window
		Me.txtDatabase.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtDatabase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDatabase.Location = New System.Drawing.Point(93, 61)
		Me.txtDatabase.Margin = New System.Windows.Forms.Padding(2)
		Me.txtDatabase.Name = "txtDatabase"
		Me.txtDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDatabase.Size = New System.Drawing.Size(230, 21)
		Me.txtDatabase.Sorted = True
		Me.txtDatabase.TabIndex = 2
		Me.txtDatabase.Text = "CoGeDati"
		Me.Nome_Az.AcceptsReturn = True
		Me.Nome_Az.BackColor = System.Drawing.SystemColors.Window
		Me.Nome_Az.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome_Az.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome_Az.Location = New System.Drawing.Point(93, 105)
		Me.Nome_Az.Margin = New System.Windows.Forms.Padding(2)
		Me.Nome_Az.MaxLength = 0
		Me.Nome_Az.Name = "Nome_Az"
		Me.Nome_Az.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome_Az.Size = New System.Drawing.Size(230, 20)
		Me.Nome_Az.TabIndex = 3
		Me.lblStep3_10.AutoSize = True
		Me.lblStep3_10.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_10.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_10.Location = New System.Drawing.Point(4, 171)
		Me.lblStep3_10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_10.Name = "lblStep3_10"
		Me.lblStep3_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_10.Size = New System.Drawing.Size(64, 13)
		Me.lblStep3_10.TabIndex = 22
		Me.lblStep3_10.Text = "Conn. Local"
		Me.lblStep3_9.AutoSize = True
		Me.lblStep3_9.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_9.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_9.Location = New System.Drawing.Point(4, 150)
		Me.lblStep3_9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_9.Name = "lblStep3_9"
		Me.lblStep3_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_9.Size = New System.Drawing.Size(69, 13)
		Me.lblStep3_9.TabIndex = 20
		Me.lblStep3_9.Text = "Conn. Server"
		Me.lblStep3_1.AutoSize = True
		Me.lblStep3_1.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_1.Location = New System.Drawing.Point(4, 128)
		Me.lblStep3_1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_1.Name = "lblStep3_1"
		Me.lblStep3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_1.Size = New System.Drawing.Size(76, 13)
		Me.lblStep3_1.TabIndex = 18
		Me.lblStep3_1.Text = "Istanza Locale"
		Me.lblStep3_6.AutoSize = True
		Me.lblStep3_6.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_6.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_6.Location = New System.Drawing.Point(7, 42)
		Me.lblStep3_6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_6.Name = "lblStep3_6"
		Me.lblStep3_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_6.Size = New System.Drawing.Size(41, 13)
		Me.lblStep3_6.TabIndex = 14
		Me.lblStep3_6.Text = "Server:"
		Me.lblStep3_5.AutoSize = True
		Me.lblStep3_5.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_5.Location = New System.Drawing.Point(7, 21)
		Me.lblStep3_5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_5.Name = "lblStep3_5"
		Me.lblStep3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_5.Size = New System.Drawing.Size(38, 13)
		Me.lblStep3_5.TabIndex = 13
		Me.lblStep3_5.Text = "Driver:"
		Me.lblStep3_4.AutoSize = True
		Me.lblStep3_4.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_4.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_4.Location = New System.Drawing.Point(7, 64)
		Me.lblStep3_4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_4.Name = "lblStep3_4"
		Me.lblStep3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_4.Size = New System.Drawing.Size(56, 13)
		Me.lblStep3_4.TabIndex = 12
		Me.lblStep3_4.Text = "Database:"
		Me._lblStep3_0.AutoSize = True
		Me._lblStep3_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_0.Location = New System.Drawing.Point(4, 86)
		Me._lblStep3_0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me._lblStep3_0.Name = "_lblStep3_0"
		Me._lblStep3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_0.Size = New System.Drawing.Size(63, 13)
		Me._lblStep3_0.TabIndex = 10
		Me._lblStep3_0.Text = "Fonte Odbc"
		Me.lblStep3_7.AutoSize = True
		Me.lblStep3_7.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_7.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_7.Location = New System.Drawing.Point(4, 107)
		Me.lblStep3_7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_7.Name = "lblStep3_7"
		Me.lblStep3_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_7.Size = New System.Drawing.Size(76, 13)
		Me.lblStep3_7.TabIndex = 9
		Me.lblStep3_7.Text = "Nome Azienda"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(454, 307)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me._fraStep3_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(190, 117)
		Me.Margin = New System.Windows.Forms.Padding(2)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FormRegistraAziendeNeiDns"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Registra Aziende Nei Dsn"
		Me._fraStep3_0.ResumeLayout(False)
		Me._fraStep3_0.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class
