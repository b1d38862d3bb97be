<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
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
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents TxtPassword As System.Windows.Forms.TextBox
	Public WithEvents TxtPassword1 As System.Windows.Forms.TextBox
    Public WithEvents TxtUserName As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents lblCompanyProduct As System.Windows.Forms.Label
	Public WithEvents lblProductName As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents PswLabels0 As System.Windows.Forms.Label
    Public WithEvents Lables0 As System.Windows.Forms.Label
	Public WithEvents lblCopyright As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command8 = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.TxtPassword = New System.Windows.Forms.TextBox()
		Me.TxtPassword1 = New System.Windows.Forms.TextBox()
		Me.TxtUserName = New System.Windows.Forms.TextBox()
		Me.lblCompanyProduct = New System.Windows.Forms.Label()
		Me.lblProductName = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.PswLabels0 = New System.Windows.Forms.Label()
		Me.Lables0 = New System.Windows.Forms.Label()
		Me.lblCopyright = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(490, 304)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(153, 49)
		Me.Command8.TabIndex = 5
		Me.Command8.TabStop = False
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command8, "Chiudi il programma")
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Picture1)
		Me.Frame1.Controls.Add(Me.TxtPassword)
		Me.Frame1.Controls.Add(Me.TxtPassword1)
		Me.Frame1.Controls.Add(Me.TxtUserName)
		Me.Frame1.Controls.Add(Me.Command8)
		Me.Frame1.Controls.Add(Me.lblCompanyProduct)
		Me.Frame1.Controls.Add(Me.lblProductName)
		Me.Frame1.Controls.Add(Me.lblVersion)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.PswLabels0)
		Me.Frame1.Controls.Add(Me.Lables0)
		Me.Frame1.Controls.Add(Me.lblCopyright)
		Me.Frame1.ForeColor = System.Drawing.Color.Black
		Me.Frame1.Location = New System.Drawing.Point(7, 40)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(655, 357)
		Me.Frame1.TabIndex = 4
		Me.Frame1.TabStop = False
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(16, 32)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(233, 137)
		Me.Picture1.TabIndex = 9
		Me.Picture1.TabStop = False
		'
		'TxtPassword
		'
		Me.TxtPassword.AcceptsReturn = True
		Me.TxtPassword.BackColor = System.Drawing.SystemColors.Window
		Me.TxtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TxtPassword.Location = New System.Drawing.Point(440, 269)
		Me.TxtPassword.MaxLength = 12
		Me.TxtPassword.Name = "TxtPassword"
		Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.TxtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtPassword.Size = New System.Drawing.Size(155, 20)
		Me.TxtPassword.TabIndex = 3
		'
		'TxtPassword1
		'
		Me.TxtPassword1.AcceptsReturn = True
		Me.TxtPassword1.BackColor = System.Drawing.SystemColors.Window
		Me.TxtPassword1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtPassword1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtPassword1.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TxtPassword1.Location = New System.Drawing.Point(440, 269)
		Me.TxtPassword1.MaxLength = 12
		Me.TxtPassword1.Name = "TxtPassword1"
		Me.TxtPassword1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.TxtPassword1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtPassword1.Size = New System.Drawing.Size(147, 20)
		Me.TxtPassword1.TabIndex = 2
		Me.TxtPassword1.Visible = False
		'
		'TxtUserName
		'
		Me.TxtUserName.AcceptsReturn = True
		Me.TxtUserName.BackColor = System.Drawing.SystemColors.Window
		Me.TxtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtUserName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtUserName.Location = New System.Drawing.Point(440, 242)
		Me.TxtUserName.MaxLength = 25
		Me.TxtUserName.Name = "TxtUserName"
		Me.TxtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtUserName.Size = New System.Drawing.Size(203, 20)
		Me.TxtUserName.TabIndex = 0
		'
		'lblCompanyProduct
		'
		Me.lblCompanyProduct.AutoSize = True
		Me.lblCompanyProduct.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompanyProduct.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompanyProduct.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyProduct.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblCompanyProduct.Location = New System.Drawing.Point(17, 168)
		Me.lblCompanyProduct.Name = "lblCompanyProduct"
		Me.lblCompanyProduct.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyProduct.Size = New System.Drawing.Size(235, 32)
		Me.lblCompanyProduct.TabIndex = 16
		Me.lblCompanyProduct.Text = "Non Profit World"
		Me.lblCompanyProduct.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblProductName
		'
		Me.lblProductName.AutoSize = True
		Me.lblProductName.BackColor = System.Drawing.SystemColors.Control
		Me.lblProductName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProductName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProductName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lblProductName.Location = New System.Drawing.Point(24, 208)
		Me.lblProductName.Name = "lblProductName"
		Me.lblProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProductName.Size = New System.Drawing.Size(228, 15)
		Me.lblProductName.TabIndex = 15
		Me.lblProductName.Text = "NON PROFIT PROJECTS MANAGEMENT "
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblVersion.Location = New System.Drawing.Point(24, 320)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(113, 15)
		Me.lblVersion.TabIndex = 14
		Me.lblVersion.Text = "Versione 8.01.0001"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(24, 231)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(158, 15)
		Me.Label1.TabIndex = 13
		Me.Label1.Text = "AND ACCOUNTING SOLVER"
		'
		'PswLabels0
		'
		Me.PswLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.PswLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.PswLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.PswLabels0.Location = New System.Drawing.Point(304, 270)
		Me.PswLabels0.Name = "PswLabels0"
		Me.PswLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PswLabels0.Size = New System.Drawing.Size(128, 17)
		Me.PswLabels0.TabIndex = 12
		Me.PswLabels0.Tag = "1029"
		Me.PswLabels0.Text = "Password:"
		'
		'Lables0
		'
		Me.Lables0.BackColor = System.Drawing.SystemColors.Control
		Me.Lables0.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lables0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Lables0.Location = New System.Drawing.Point(304, 243)
		Me.Lables0.Name = "Lables0"
		Me.Lables0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lables0.Size = New System.Drawing.Size(96, 17)
		Me.Lables0.TabIndex = 11
		Me.Lables0.Tag = "1028"
		Me.Lables0.Text = "User Name"
		'
		'lblCopyright
		'
		Me.lblCopyright.BackColor = System.Drawing.SystemColors.Control
		Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCopyright.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCopyright.Location = New System.Drawing.Point(24, 336)
		Me.lblCopyright.Name = "lblCopyright"
		Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCopyright.Size = New System.Drawing.Size(265, 17)
		Me.lblCopyright.TabIndex = 10
		Me.lblCopyright.Text = "Copyright Luca Bianchi"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-174, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1017, 29)
		Me.Label21.TabIndex = 1
		Me.Label21.Text = "Login"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'About
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(669, 403)
		Me.ControlBox = False
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(17, 94)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "About"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
