<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_1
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
	Public WithEvents Command15 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command28 As System.Windows.Forms.Button
	Public WithEvents Command17 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command24 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Command86 As System.Windows.Forms.Button
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents lblCopyright As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents lblLabels0 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_1))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command8 = New System.Windows.Forms.Button()
		Me.Command15 = New System.Windows.Forms.Button()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command28 = New System.Windows.Forms.Button()
		Me.Command17 = New System.Windows.Forms.Button()
		Me.Command5 = New System.Windows.Forms.Button()
		Me.Command24 = New System.Windows.Forms.Button()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.Command10 = New System.Windows.Forms.Button()
		Me.Command86 = New System.Windows.Forms.Button()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.ComboLingua = New System.Windows.Forms.ComboBox()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.lblCopyright = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.lblLabels0 = New System.Windows.Forms.Label()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Frame4.SuspendLayout()
		Me.SuspendLayout()
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(450, 349)
		Me.Command8.Margin = New System.Windows.Forms.Padding(2)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(136, 58)
		Me.Command8.TabIndex = 16
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command8, "Chiudi il programma")
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Command15
		'
		Me.Command15.BackColor = System.Drawing.SystemColors.Control
		Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
		Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command15.Location = New System.Drawing.Point(210, 219)
		Me.Command15.Margin = New System.Windows.Forms.Padding(2)
		Me.Command15.Name = "Command15"
		Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command15.Size = New System.Drawing.Size(166, 58)
		Me.Command15.TabIndex = 17
		Me.Command15.Text = "Change DataBase"
		Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command15.UseVisualStyleBackColor = False
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.Command3)
		Me.Frame4.Controls.Add(Me.Command1)
		Me.Frame4.Controls.Add(Me.Command4)
		Me.Frame4.Controls.Add(Me.Command15)
		Me.Frame4.Controls.Add(Me.Command6)
		Me.Frame4.Controls.Add(Me.Command28)
		Me.Frame4.Controls.Add(Me.Command17)
		Me.Frame4.Controls.Add(Me.Command5)
		Me.Frame4.Controls.Add(Me.Command24)
		Me.Frame4.Controls.Add(Me.Command7)
		Me.Frame4.Controls.Add(Me.Command9)
		Me.Frame4.Controls.Add(Me.Command10)
		Me.Frame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Frame4.Location = New System.Drawing.Point(8, 57)
		Me.Frame4.Margin = New System.Windows.Forms.Padding(2)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(579, 286)
		Me.Frame4.TabIndex = 3
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "Start menu"
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command3.Location = New System.Drawing.Point(210, 24)
		Me.Command3.Margin = New System.Windows.Forms.Padding(2)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(166, 58)
		Me.Command3.TabIndex = 14
		Me.Command3.Text = "Budgets"
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(22, 24)
		Me.Command1.Margin = New System.Windows.Forms.Padding(2)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(166, 58)
		Me.Command1.TabIndex = 13
		Me.Command1.Text = "Basic Tables"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command4.Location = New System.Drawing.Point(22, 89)
		Me.Command4.Margin = New System.Windows.Forms.Padding(2)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(166, 58)
		Me.Command4.TabIndex = 12
		Me.Command4.Text = "Book Keeping"
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command6.Location = New System.Drawing.Point(398, 152)
		Me.Command6.Margin = New System.Windows.Forms.Padding(2)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(166, 58)
		Me.Command6.TabIndex = 11
		Me.Command6.Text = "Utilities"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Command28
		'
		Me.Command28.BackColor = System.Drawing.SystemColors.Control
		Me.Command28.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command28.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command28.Image = CType(resources.GetObject("Command28.Image"), System.Drawing.Image)
		Me.Command28.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command28.Location = New System.Drawing.Point(22, 219)
		Me.Command28.Margin = New System.Windows.Forms.Padding(2)
		Me.Command28.Name = "Command28"
		Me.Command28.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command28.Size = New System.Drawing.Size(166, 58)
		Me.Command28.TabIndex = 10
		Me.Command28.Text = "Orders"
		Me.Command28.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command28.UseVisualStyleBackColor = False
		Me.Command28.Visible = False
		'
		'Command17
		'
		Me.Command17.BackColor = System.Drawing.SystemColors.Control
		Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command17.Image = CType(resources.GetObject("Command17.Image"), System.Drawing.Image)
		Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command17.Location = New System.Drawing.Point(398, 24)
		Me.Command17.Margin = New System.Windows.Forms.Padding(2)
		Me.Command17.Name = "Command17"
		Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command17.Size = New System.Drawing.Size(166, 58)
		Me.Command17.TabIndex = 9
		Me.Command17.Text = "Currencies"
		Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command17.UseVisualStyleBackColor = False
		'
		'Command5
		'
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
		Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command5.Location = New System.Drawing.Point(398, 89)
		Me.Command5.Margin = New System.Windows.Forms.Padding(2)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(166, 58)
		Me.Command5.TabIndex = 8
		Me.Command5.Text = "Prints"
		Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command5.UseVisualStyleBackColor = False
		'
		'Command24
		'
		Me.Command24.BackColor = System.Drawing.SystemColors.Control
		Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
		Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command24.Location = New System.Drawing.Point(210, 89)
		Me.Command24.Margin = New System.Windows.Forms.Padding(2)
		Me.Command24.Name = "Command24"
		Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command24.Size = New System.Drawing.Size(166, 58)
		Me.Command24.TabIndex = 7
		Me.Command24.Text = "Views"
		Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command24.UseVisualStyleBackColor = False
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command7.Location = New System.Drawing.Point(22, 152)
		Me.Command7.Margin = New System.Windows.Forms.Padding(2)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(166, 58)
		Me.Command7.TabIndex = 6
		Me.Command7.Text = "Resumes"
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command9
		'
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command9.Location = New System.Drawing.Point(210, 152)
		Me.Command9.Margin = New System.Windows.Forms.Padding(2)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(166, 58)
		Me.Command9.TabIndex = 5
		Me.Command9.Text = "Financial Plan"
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command9.UseVisualStyleBackColor = False
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
		Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command10.Location = New System.Drawing.Point(398, 219)
		Me.Command10.Margin = New System.Windows.Forms.Padding(2)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(166, 58)
		Me.Command10.TabIndex = 4
		Me.Command10.Text = "Synchro"
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command10.UseVisualStyleBackColor = False
		'
		'Command86
		'
		Me.Command86.BackColor = System.Drawing.SystemColors.Control
		Me.Command86.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command86.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command86.Image = CType(resources.GetObject("Command86.Image"), System.Drawing.Image)
		Me.Command86.Location = New System.Drawing.Point(166, 349)
		Me.Command86.Margin = New System.Windows.Forms.Padding(2)
		Me.Command86.Name = "Command86"
		Me.Command86.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command86.Size = New System.Drawing.Size(136, 58)
		Me.Command86.TabIndex = 2
		Me.Command86.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command86.UseVisualStyleBackColor = False
		Me.Command86.Visible = False
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(80, 32)
		Me.Text1.Margin = New System.Windows.Forms.Padding(2)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.ReadOnly = True
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(258, 20)
		Me.Text1.TabIndex = 1
		Me.Text1.TabStop = False
		Me.Text1.Text = "Text1"
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(540, 32)
		Me.ComboLingua.Margin = New System.Windows.Forms.Padding(2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(48, 21)
		Me.ComboLingua.TabIndex = 0
		Me.ComboLingua.Text = "EN"
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(345, 43)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(189, 10)
		Me.ProgressBar1.TabIndex = 21
		Me.ProgressBar1.Visible = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-181, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(954, 26)
		Me.Label21.TabIndex = 25
		Me.Label21.Text = "Start Menu"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblCopyright
		'
		Me.lblCopyright.BackColor = System.Drawing.SystemColors.Control
		Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCopyright.ForeColor = System.Drawing.Color.Navy
		Me.lblCopyright.Location = New System.Drawing.Point(13, 389)
		Me.lblCopyright.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblCopyright.Name = "lblCopyright"
		Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCopyright.Size = New System.Drawing.Size(149, 18)
		Me.lblCopyright.TabIndex = 24
		Me.lblCopyright.Text = "Copyright WelraTo"
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.Color.Navy
		Me.lblVersion.Location = New System.Drawing.Point(13, 358)
		Me.lblVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(108, 14)
		Me.lblVersion.TabIndex = 23
		Me.lblVersion.Text = "Versione 8.01.0001"
		'
		'lblLabels0
		'
		Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels0.ForeColor = System.Drawing.Color.Navy
		Me.lblLabels0.Location = New System.Drawing.Point(8, 32)
		Me.lblLabels0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblLabels0.Name = "lblLabels0"
		Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels0.Size = New System.Drawing.Size(76, 18)
		Me.lblLabels0.TabIndex = 22
		Me.lblLabels0.Text = "DataBase"
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button1.Location = New System.Drawing.Point(308, 349)
		Me.Button1.Margin = New System.Windows.Forms.Padding(4)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(136, 58)
		Me.Button1.TabIndex = 26
		Me.Button1.Text = "Backup"
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.HighlightText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(13, 373)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(55, 15)
		Me.Label3.TabIndex = 27
		Me.Label3.Text = "SQL Ver."
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Button1.Text = "Backups"
		Me.Command1.Text = "Basic Tables"
		Me.Command15.Text = "Change Company"
		Me.Command17.Text = "Currencies"
		Me.Command24.Text = "Views"
		Me.Command28.Text = "Orders"
		Me.Command3.Text = "Budgets"
		Me.Command4.Text = "Book-Keeping"
		Me.Command5.Text = "Prints"
		Me.Command6.Text = "Utilities"
		Me.Command7.Text = "Trial Balances"
		Me.Command9.Text = "Financial Plan"
		Me.lblLabels0.Text = "DataBase"
		'
		'Avvio_1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(592, 414)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.Command86)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.lblCopyright)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblLabels0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(5, 29)
		Me.Margin = New System.Windows.Forms.Padding(2)
		Me.Name = "Avvio_1"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Npw System"
		Me.Frame4.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Button1 As Button
	Public WithEvents Label3 As Label
#End Region
End Class
