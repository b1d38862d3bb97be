<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cancellazione_conti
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
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Numero As System.Windows.Forms.TextBox
	Public WithEvents Nome As System.Windows.Forms.TextBox
	Public WithEvents Id_tipo_conto As System.Windows.Forms.TextBox
	Public WithEvents Id_chiave As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents DCProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'IMPORTANT: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cancellazione_conti))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Option11 = New System.Windows.Forms.RadioButton
		Me.Option10 = New System.Windows.Forms.RadioButton
		Me.Command2 = New System.Windows.Forms.Button
		Me.Numero = New System.Windows.Forms.TextBox
		Me.Nome = New System.Windows.Forms.TextBox
		Me.Id_tipo_conto = New System.Windows.Forms.TextBox
		Me.Id_chiave = New System.Windows.Forms.TextBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.DCProgetto = New System.Windows.Forms.ComboBox
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'Option11
		'
		Me.Option11.BackColor = System.Drawing.SystemColors.Control
		Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option11.Location = New System.Drawing.Point(508, 37)
		Me.Option11.Name = "Option11"
		Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option11.Size = New System.Drawing.Size(17, 17)
		Me.Option11.TabIndex = 17
		Me.Option11.TabStop = True
		Me.Option11.UseVisualStyleBackColor = False
		'
		'Option10
		'
		Me.Option10.BackColor = System.Drawing.SystemColors.Control
		Me.Option10.Checked = True
		Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option10.Location = New System.Drawing.Point(300, 37)
		Me.Option10.Name = "Option10"
		Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option10.Size = New System.Drawing.Size(17, 17)
		Me.Option10.TabIndex = 16
		Me.Option10.TabStop = True
		Me.Option10.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(364, 225)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(161, 57)
		Me.Command2.TabIndex = 15
		Me.Command2.Text = "Empty Budget by Project"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Numero
		'
		Me.Numero.AcceptsReturn = True
		Me.Numero.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Numero.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Numero.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Numero.Location = New System.Drawing.Point(127, 126)
		Me.Numero.MaxLength = 0
		Me.Numero.Name = "Numero"
		Me.Numero.ReadOnly = True
		Me.Numero.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Numero.Size = New System.Drawing.Size(400, 20)
		Me.Numero.TabIndex = 8
		Me.Numero.TabStop = False
		'
		'Nome
		'
		Me.Nome.AcceptsReturn = True
		Me.Nome.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome.Location = New System.Drawing.Point(127, 149)
		Me.Nome.MaxLength = 0
		Me.Nome.Name = "Nome"
		Me.Nome.ReadOnly = True
		Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome.Size = New System.Drawing.Size(400, 20)
		Me.Nome.TabIndex = 7
		Me.Nome.TabStop = False
		'
		'Id_tipo_conto
		'
		Me.Id_tipo_conto.AcceptsReturn = True
		Me.Id_tipo_conto.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Id_tipo_conto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Id_tipo_conto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Id_tipo_conto.Location = New System.Drawing.Point(127, 172)
		Me.Id_tipo_conto.MaxLength = 0
		Me.Id_tipo_conto.Name = "Id_tipo_conto"
		Me.Id_tipo_conto.ReadOnly = True
		Me.Id_tipo_conto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Id_tipo_conto.Size = New System.Drawing.Size(400, 20)
		Me.Id_tipo_conto.TabIndex = 6
		Me.Id_tipo_conto.TabStop = False
		'
		'Id_chiave
		'
		Me.Id_chiave.AcceptsReturn = True
		Me.Id_chiave.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Id_chiave.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Id_chiave.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Id_chiave.Location = New System.Drawing.Point(127, 195)
		Me.Id_chiave.MaxLength = 0
		Me.Id_chiave.Name = "Id_chiave"
		Me.Id_chiave.ReadOnly = True
		Me.Id_chiave.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Id_chiave.Size = New System.Drawing.Size(400, 20)
		Me.Id_chiave.TabIndex = 5
		Me.Id_chiave.TabStop = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(197, 225)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(161, 57)
		Me.Command1.TabIndex = 4
		Me.Command1.Text = "Delete B.Item"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(367, 288)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(161, 57)
		Me.Command4.TabIndex = 3
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'DCProgetto
		'
		Me.DCProgetto.FormattingEnabled = True
		Me.DCProgetto.Location = New System.Drawing.Point(144, 60)
		Me.DCProgetto.Name = "DCProgetto"
		Me.DCProgetto.Size = New System.Drawing.Size(381, 21)
		Me.DCProgetto.TabIndex = 0
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(144, 84)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(381, 21)
		Me.DCBItem.TabIndex = 1
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.SystemColors.Control
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label25.Location = New System.Drawing.Point(141, 37)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(153, 17)
		Me.Label25.TabIndex = 19
		Me.Label25.Text = "View: Digit B.Items"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label24.Location = New System.Drawing.Point(332, 37)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(170, 17)
		Me.Label24.TabIndex = 18
		Me.Label24.Text = "Only B.Items Project A---->Z"
		Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(7, 86)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(137, 17)
		Me.Label1.TabIndex = 14
		Me.Label1.Text = "Account to be deleted"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(8, 129)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(97, 17)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "Account Number"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(7, 152)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(89, 17)
		Me.Label3.TabIndex = 12
		Me.Label3.Text = "Account Name"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(7, 175)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(89, 17)
		Me.Label4.TabIndex = 11
		Me.Label4.Text = "Account kind"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(7, 198)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(73, 17)
		Me.Label5.TabIndex = 10
		Me.Label5.Text = "Key"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(7, 62)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(113, 17)
		Me.Label6.TabIndex = 9
		Me.Label6.Text = "Project"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromARGB(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-99, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(735, 26)
		Me.Label21.TabIndex = 2
		Me.Label21.Text = "BL - Removal Procedure"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Cancellazione_conti
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(537, 347)
		Me.Controls.Add(Me.Option11)
		Me.Controls.Add(Me.Option10)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Numero)
		Me.Controls.Add(Me.Nome)
		Me.Controls.Add(Me.Id_tipo_conto)
		Me.Controls.Add(Me.Id_chiave)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.DCProgetto)
		Me.Controls.Add(Me.DCBItem)
		Me.Controls.Add(Me.Label25)
		Me.Controls.Add(Me.Label24)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "Cancellazione_conti"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
