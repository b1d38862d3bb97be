<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class avvio_anagrafica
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
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents ComAnagr8 As System.Windows.Forms.Button
	Public WithEvents ComAnagr9 As System.Windows.Forms.Button
	Public WithEvents ComAnagr13 As System.Windows.Forms.Button
	Public WithEvents ComAnagr12 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ComAnagr32 As System.Windows.Forms.Button
	Public WithEvents ComAnagr2 As System.Windows.Forms.Button
	Public WithEvents ComAnagr1 As System.Windows.Forms.Button
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ComAnagr10 As System.Windows.Forms.Button
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(avvio_anagrafica))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.ComAnagr8 = New System.Windows.Forms.Button
		Me.ComAnagr9 = New System.Windows.Forms.Button
		Me.ComAnagr13 = New System.Windows.Forms.Button
		Me.ComAnagr12 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.ComAnagr32 = New System.Windows.Forms.Button
		Me.ComAnagr2 = New System.Windows.Forms.Button
		Me.ComAnagr1 = New System.Windows.Forms.Button
		Me.Combo1 = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.ComAnagr10 = New System.Windows.Forms.Button
		Me.Label21 = New System.Windows.Forms.Label
		Me.Button3 = New System.Windows.Forms.Button
		Me.Button1 = New System.Windows.Forms.Button
		Me.CD = New System.Windows.Forms.OpenFileDialog
		Me.Button2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
		Me.ComboLingua.Margin = New System.Windows.Forms.Padding(2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(48, 21)
		Me.ComboLingua.TabIndex = 18
		Me.ComboLingua.Text = "IT"
		'
		'ComAnagr8
		'
		Me.ComAnagr8.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr8.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr8.Image = CType(resources.GetObject("ComAnagr8.Image"), System.Drawing.Image)
		Me.ComAnagr8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr8.Location = New System.Drawing.Point(11, 73)
		Me.ComAnagr8.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr8.Name = "ComAnagr8"
		Me.ComAnagr8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr8.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr8.TabIndex = 8
		Me.ComAnagr8.Text = "Insert Deb/Creditor"
		Me.ComAnagr8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr8.UseVisualStyleBackColor = False
		'
		'ComAnagr9
		'
		Me.ComAnagr9.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr9.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr9.Image = CType(resources.GetObject("ComAnagr9.Image"), System.Drawing.Image)
		Me.ComAnagr9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr9.Location = New System.Drawing.Point(172, 73)
		Me.ComAnagr9.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr9.Name = "ComAnagr9"
		Me.ComAnagr9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr9.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr9.TabIndex = 9
		Me.ComAnagr9.Text = "Amend  Deb/Creditors"
		Me.ComAnagr9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr9.UseVisualStyleBackColor = False
		'
		'ComAnagr13
		'
		Me.ComAnagr13.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr13.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr13.Image = CType(resources.GetObject("ComAnagr13.Image"), System.Drawing.Image)
		Me.ComAnagr13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr13.Location = New System.Drawing.Point(172, 185)
		Me.ComAnagr13.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr13.Name = "ComAnagr13"
		Me.ComAnagr13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr13.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr13.TabIndex = 10
		Me.ComAnagr13.Text = "Modify Positions"
		Me.ComAnagr13.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr13.UseVisualStyleBackColor = False
		'
		'ComAnagr12
		'
		Me.ComAnagr12.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr12.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr12.Image = CType(resources.GetObject("ComAnagr12.Image"), System.Drawing.Image)
		Me.ComAnagr12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr12.Location = New System.Drawing.Point(11, 293)
		Me.ComAnagr12.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr12.Name = "ComAnagr12"
		Me.ComAnagr12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr12.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr12.TabIndex = 16
		Me.ComAnagr12.Text = "Terms of payment"
		Me.ComAnagr12.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr12.UseVisualStyleBackColor = False
		Me.ComAnagr12.Visible = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(172, 293)
		Me.Command1.Margin = New System.Windows.Forms.Padding(2)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(162, 50)
		Me.Command1.TabIndex = 19
		Me.Command1.Text = "Assets"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		Me.Command1.Visible = False
		'
		'ComAnagr32
		'
		Me.ComAnagr32.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr32.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr32.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr32.Image = CType(resources.GetObject("ComAnagr32.Image"), System.Drawing.Image)
		Me.ComAnagr32.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr32.Location = New System.Drawing.Point(11, 185)
		Me.ComAnagr32.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr32.Name = "ComAnagr32"
		Me.ComAnagr32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr32.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr32.TabIndex = 7
		Me.ComAnagr32.Text = "Bank Accounts"
		Me.ComAnagr32.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr32.UseVisualStyleBackColor = False
		'
		'ComAnagr2
		'
		Me.ComAnagr2.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr2.Image = CType(resources.GetObject("ComAnagr2.Image"), System.Drawing.Image)
		Me.ComAnagr2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr2.Location = New System.Drawing.Point(172, 293)
		Me.ComAnagr2.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr2.Name = "ComAnagr2"
		Me.ComAnagr2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr2.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr2.TabIndex = 14
		Me.ComAnagr2.Text = "Town"
		Me.ComAnagr2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr2.UseVisualStyleBackColor = False
		Me.ComAnagr2.Visible = False
		'
		'ComAnagr1
		'
		Me.ComAnagr1.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr1.Image = CType(resources.GetObject("ComAnagr1.Image"), System.Drawing.Image)
		Me.ComAnagr1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.ComAnagr1.Location = New System.Drawing.Point(11, 239)
		Me.ComAnagr1.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr1.Name = "ComAnagr1"
		Me.ComAnagr1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr1.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr1.TabIndex = 15
		Me.ComAnagr1.Text = "Locali Staff Charges - Tables"
		Me.ComAnagr1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ComAnagr1.UseVisualStyleBackColor = False
		'
		'Combo1
		'
		Me.Combo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo1.Location = New System.Drawing.Point(76, 38)
		Me.Combo1.Margin = New System.Windows.Forms.Padding(2)
		Me.Combo1.Name = "Combo1"
		Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo1.Size = New System.Drawing.Size(258, 21)
		Me.Combo1.TabIndex = 3
		Me.Combo1.TabStop = False
		Me.Combo1.Text = "Seleziona"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(8, 41)
		Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(69, 18)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "DataBase"
		'
		'ComAnagr10
		'
		Me.ComAnagr10.BackColor = System.Drawing.SystemColors.Control
		Me.ComAnagr10.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComAnagr10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ComAnagr10.Image = CType(resources.GetObject("ComAnagr10.Image"), System.Drawing.Image)
		Me.ComAnagr10.Location = New System.Drawing.Point(334, 239)
		Me.ComAnagr10.Margin = New System.Windows.Forms.Padding(2)
		Me.ComAnagr10.Name = "ComAnagr10"
		Me.ComAnagr10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComAnagr10.Size = New System.Drawing.Size(162, 50)
		Me.ComAnagr10.TabIndex = 1
		Me.ComAnagr10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ComAnagr10.UseVisualStyleBackColor = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-106, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(712, 26)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Basic Tables"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Button3
		'
		Me.Button3.BackColor = System.Drawing.SystemColors.Control
		Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
		Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button3.Location = New System.Drawing.Point(11, 129)
		Me.Button3.Margin = New System.Windows.Forms.Padding(4)
		Me.Button3.Name = "Button3"
		Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button3.Size = New System.Drawing.Size(162, 50)
		Me.Button3.TabIndex = 45
		Me.Button3.Text = "Exp. Deb/Creditors"
		Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button3.UseVisualStyleBackColor = False
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button1.Location = New System.Drawing.Point(172, 129)
		Me.Button1.Margin = New System.Windows.Forms.Padding(4)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(162, 50)
		Me.Button1.TabIndex = 46
		Me.Button1.Text = "Imp. Deb/Creditors"
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button1.UseVisualStyleBackColor = False
		'
		'CD
		'
		Me.CD.FileName = "OpenFileDialog1"
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.Control
		Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
		Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button2.Location = New System.Drawing.Point(172, 239)
		Me.Button2.Margin = New System.Windows.Forms.Padding(2)
		Me.Button2.Name = "Button2"
		Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button2.Size = New System.Drawing.Size(162, 50)
		Me.Button2.TabIndex = 47
		Me.Button2.Text = "Locali Staff Charges - Std"
		Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button2.UseVisualStyleBackColor = False
		'
		'avvio_anagrafica
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(500, 298)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.Combo1)
		Me.Controls.Add(Me.ComAnagr8)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.ComAnagr9)
		Me.Controls.Add(Me.ComAnagr13)
		Me.Controls.Add(Me.ComAnagr32)
		Me.Controls.Add(Me.ComAnagr12)
		Me.Controls.Add(Me.ComAnagr1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.ComAnagr2)
		Me.Controls.Add(Me.ComAnagr10)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(5, 29)
		Me.Margin = New System.Windows.Forms.Padding(2)
		Me.MaximizeBox = False
		Me.Name = "avvio_anagrafica"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.ResumeLayout(False)

	End Sub
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CD As System.Windows.Forms.OpenFileDialog
    Public WithEvents Button2 As System.Windows.Forms.Button
#End Region 
End Class
