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
			Static fTerminateCalled As Boolean
			If Not fTerminateCalled Then
				Form_Terminate_Renamed()
				fTerminateCalled = True
			End If
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Frame9 As System.Windows.Forms.GroupBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command16 As System.Windows.Forms.Button
	Public WithEvents Frame7 As System.Windows.Forms.GroupBox
	Public WithEvents Command15 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command13 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents Frame8 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Command14 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command17 As System.Windows.Forms.Button
	Public WithEvents Frame6 As System.Windows.Forms.GroupBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblCopyright As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_1))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Command8 = New System.Windows.Forms.Button
		Me.Combo1 = New System.Windows.Forms.ComboBox
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Frame9 = New System.Windows.Forms.GroupBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.Command6 = New System.Windows.Forms.Button
		Me.Frame7 = New System.Windows.Forms.GroupBox
		Me.Command16 = New System.Windows.Forms.Button
		Me.Command15 = New System.Windows.Forms.Button
		Me.Frame8 = New System.Windows.Forms.GroupBox
		Me.Command5 = New System.Windows.Forms.Button
		Me.Command13 = New System.Windows.Forms.Button
		Me.Command7 = New System.Windows.Forms.Button
		Me.Command10 = New System.Windows.Forms.Button
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.Command3 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Frame6 = New System.Windows.Forms.GroupBox
		Me.Command14 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command17 = New System.Windows.Forms.Button
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblCopyright = New System.Windows.Forms.Label
		Me.lblVersion = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
		Me.Frame2.SuspendLayout()
		Me.Frame9.SuspendLayout()
		Me.Frame7.SuspendLayout()
		Me.Frame8.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame6.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(581, 593)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(146, 58)
		Me.Command8.TabIndex = 33
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command8, "Chiudi il programma")
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Combo1
		'
		Me.Combo1.BackColor = System.Drawing.SystemColors.Control
		Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo1.Location = New System.Drawing.Point(184, 601)
		Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
		Me.Combo1.Name = "Combo1"
		Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo1.Size = New System.Drawing.Size(181, 21)
		Me.Combo1.TabIndex = 38
		Me.Combo1.Text = "Manage VAT"
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(322, 57)
		Me.Text1.Margin = New System.Windows.Forms.Padding(4)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.ReadOnly = True
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(405, 20)
		Me.Text1.TabIndex = 35
		Me.Text1.TabStop = False
		Me.Text1.Text = "Text1"
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.ProgressBar1)
		Me.Frame2.Controls.Add(Me.Frame9)
		Me.Frame2.Controls.Add(Me.Frame7)
		Me.Frame2.Controls.Add(Me.Command15)
		Me.Frame2.Controls.Add(Me.Frame8)
		Me.Frame2.Controls.Add(Me.Frame4)
		Me.Frame2.Controls.Add(Me.Frame6)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(11, 123)
		Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(716, 465)
		Me.Frame2.TabIndex = 1
		Me.Frame2.TabStop = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(728, 404)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(350, 9)
		Me.ProgressBar1.TabIndex = 4
		Me.ProgressBar1.Visible = False
		'
		'Frame9
		'
		Me.Frame9.BackColor = System.Drawing.SystemColors.Control
		Me.Frame9.Controls.Add(Me.Button1)
		Me.Frame9.Controls.Add(Me.Command6)
		Me.Frame9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame9.Location = New System.Drawing.Point(268, 338)
		Me.Frame9.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame9.Name = "Frame9"
		Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame9.Size = New System.Drawing.Size(437, 100)
		Me.Frame9.TabIndex = 5
		Me.Frame9.TabStop = False
		Me.Frame9.Text = "Utilities"
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button1.Location = New System.Drawing.Point(242, 15)
		Me.Button1.Margin = New System.Windows.Forms.Padding(4)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(184, 70)
		Me.Button1.TabIndex = 13
		Me.Button1.Text = "Synchro"
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command6.Location = New System.Drawing.Point(11, 15)
		Me.Command6.Margin = New System.Windows.Forms.Padding(4)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(184, 70)
		Me.Command6.TabIndex = 12
		Me.Command6.Text = "Utilities"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Frame7
		'
		Me.Frame7.BackColor = System.Drawing.SystemColors.Control
		Me.Frame7.Controls.Add(Me.Command16)
		Me.Frame7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame7.Location = New System.Drawing.Point(8, 338)
		Me.Frame7.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame7.Name = "Frame7"
		Me.Frame7.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame7.Size = New System.Drawing.Size(252, 100)
		Me.Frame7.TabIndex = 4
		Me.Frame7.TabStop = False
		Me.Frame7.Text = "Timetable Deb/Credits"
		'
		'Command16
		'
		Me.Command16.BackColor = System.Drawing.SystemColors.Control
		Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
		Me.Command16.Location = New System.Drawing.Point(44, 20)
		Me.Command16.Margin = New System.Windows.Forms.Padding(4)
		Me.Command16.Name = "Command16"
		Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command16.Size = New System.Drawing.Size(164, 70)
		Me.Command16.TabIndex = 11
		Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command16.UseVisualStyleBackColor = False
		'
		'Command15
		'
		Me.Command15.BackColor = System.Drawing.SystemColors.Control
		Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
		Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command15.Location = New System.Drawing.Point(11, 20)
		Me.Command15.Margin = New System.Windows.Forms.Padding(4)
		Me.Command15.Name = "Command15"
		Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command15.Size = New System.Drawing.Size(183, 90)
		Me.Command15.TabIndex = 35
		Me.Command15.Text = "Change Company"
		Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command15.UseVisualStyleBackColor = False
		'
		'Frame8
		'
		Me.Frame8.BackColor = System.Drawing.SystemColors.Control
		Me.Frame8.Controls.Add(Me.Command5)
		Me.Frame8.Controls.Add(Me.Command13)
		Me.Frame8.Controls.Add(Me.Command7)
		Me.Frame8.Controls.Add(Me.Command10)
		Me.Frame8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame8.Location = New System.Drawing.Point(8, 236)
		Me.Frame8.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame8.Name = "Frame8"
		Me.Frame8.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame8.Size = New System.Drawing.Size(698, 99)
		Me.Frame8.TabIndex = 2
		Me.Frame8.TabStop = False
		Me.Frame8.Text = "Reporting"
		'
		'Command5
		'
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
		Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command5.Location = New System.Drawing.Point(355, 19)
		Me.Command5.Margin = New System.Windows.Forms.Padding(4)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(160, 70)
		Me.Command5.TabIndex = 8
		Me.Command5.Text = "Financial Plan"
		Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command5.UseVisualStyleBackColor = False
		'
		'Command13
		'
		Me.Command13.BackColor = System.Drawing.SystemColors.Control
		Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command13.Image = CType(resources.GetObject("Command13.Image"), System.Drawing.Image)
		Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command13.Location = New System.Drawing.Point(183, 19)
		Me.Command13.Margin = New System.Windows.Forms.Padding(4)
		Me.Command13.Name = "Command13"
		Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command13.Size = New System.Drawing.Size(160, 70)
		Me.Command13.TabIndex = 7
		Me.Command13.Text = "Prints"
		Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command13.UseVisualStyleBackColor = False
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command7.Location = New System.Drawing.Point(11, 19)
		Me.Command7.Margin = New System.Windows.Forms.Padding(4)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(160, 70)
		Me.Command7.TabIndex = 6
		Me.Command7.Text = "Views"
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
		Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command10.Location = New System.Drawing.Point(527, 19)
		Me.Command10.Margin = New System.Windows.Forms.Padding(4)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(161, 70)
		Me.Command10.TabIndex = 9
		Me.Command10.Text = "Trial B. and Masters"
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command10.UseVisualStyleBackColor = False
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.Command3)
		Me.Frame4.Controls.Add(Me.Command1)
		Me.Frame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame4.Location = New System.Drawing.Point(203, 10)
		Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(503, 110)
		Me.Frame4.TabIndex = 0
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "Basic Tables"
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command3.Location = New System.Drawing.Point(245, 19)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(246, 81)
		Me.Command3.TabIndex = 1
		Me.Command3.Text = "Chart of Accounts, Projects and Statements"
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
		Me.Command1.Location = New System.Drawing.Point(11, 20)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(225, 80)
		Me.Command1.TabIndex = 0
		Me.Command1.Text = "Basic Tables"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Frame6
		'
		Me.Frame6.BackColor = System.Drawing.SystemColors.Control
		Me.Frame6.Controls.Add(Me.Command14)
		Me.Frame6.Controls.Add(Me.Command4)
		Me.Frame6.Controls.Add(Me.Command17)
		Me.Frame6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame6.Location = New System.Drawing.Point(8, 123)
		Me.Frame6.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame6.Name = "Frame6"
		Me.Frame6.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame6.Size = New System.Drawing.Size(698, 110)
		Me.Frame6.TabIndex = 1
		Me.Frame6.TabStop = False
		'
		'Command14
		'
		Me.Command14.BackColor = System.Drawing.SystemColors.Control
		Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command14.Image = CType(resources.GetObject("Command14.Image"), System.Drawing.Image)
		Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command14.Location = New System.Drawing.Point(235, 15)
		Me.Command14.Margin = New System.Windows.Forms.Padding(4)
		Me.Command14.Name = "Command14"
		Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command14.Size = New System.Drawing.Size(228, 80)
		Me.Command14.TabIndex = 3
		Me.Command14.Text = "Manage VAT"
		Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command14.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command4.Location = New System.Drawing.Point(7, 15)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(228, 80)
		Me.Command4.TabIndex = 2
		Me.Command4.Text = "Bookkeeping"
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command17
		'
		Me.Command17.BackColor = System.Drawing.SystemColors.Control
		Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command17.Image = CType(resources.GetObject("Command17.Image"), System.Drawing.Image)
		Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command17.Location = New System.Drawing.Point(463, 15)
		Me.Command17.Margin = New System.Windows.Forms.Padding(4)
		Me.Command17.Name = "Command17"
		Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command17.Size = New System.Drawing.Size(228, 80)
		Me.Command17.TabIndex = 4
		Me.Command17.Text = "Manage currency"
		Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command17.UseVisualStyleBackColor = False
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(11, 57)
		Me.Picture1.Margin = New System.Windows.Forms.Padding(4)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(160, 68)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.Picture1.TabIndex = 2
		Me.Picture1.TabStop = False
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(13, 604)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(103, 15)
		Me.Label1.TabIndex = 39
		Me.Label1.Text = "Program Version"
		'
		'lblCopyright
		'
		Me.lblCopyright.BackColor = System.Drawing.SystemColors.Control
		Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCopyright.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblCopyright.Location = New System.Drawing.Point(399, 630)
		Me.lblCopyright.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblCopyright.Name = "lblCopyright"
		Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCopyright.Size = New System.Drawing.Size(155, 15)
		Me.lblCopyright.TabIndex = 21
		Me.lblCopyright.Text = "Copyright Luca Bianchi"
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblVersion.Location = New System.Drawing.Point(13, 630)
		Me.lblVersion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(115, 15)
		Me.lblVersion.TabIndex = 20
		Me.lblVersion.Text = "Versione 8.01.0001"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-492, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1717, 50)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Start Menu"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Control
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(674, 101)
		Me.ComboLingua.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(53, 21)
		Me.ComboLingua.TabIndex = 40
		Me.ComboLingua.Text = "IT"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.HighlightText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(271, 630)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(55, 15)
		Me.Label3.TabIndex = 41
		Me.Label3.Text = "SQL Ver."
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Avvio_1
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.ClientSize = New System.Drawing.Size(733, 659)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Command8)
		Me.Controls.Add(Me.Combo1)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.lblCopyright)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.Blue
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 49)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "Avvio_1"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Npw "
		Me.Frame2.ResumeLayout(False)
		Me.Frame9.ResumeLayout(False)
		Me.Frame7.ResumeLayout(False)
		Me.Frame8.ResumeLayout(False)
		Me.Frame4.ResumeLayout(False)
		Me.Frame6.ResumeLayout(False)
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
#End Region
End Class
