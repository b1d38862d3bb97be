<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabelleBustePaga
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
	Public WithEvents Titolo As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents DcCombo0 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo4 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo5 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo6 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo7 As System.Windows.Forms.ComboBox
	Public WithEvents DcCombo8 As System.Windows.Forms.ComboBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabelleBustePaga))
        Me.Titolo = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.DcCombo0 = New System.Windows.Forms.ComboBox()
        Me.DcCombo1 = New System.Windows.Forms.ComboBox()
        Me.DcCombo2 = New System.Windows.Forms.ComboBox()
        Me.DcCombo3 = New System.Windows.Forms.ComboBox()
        Me.DcCombo4 = New System.Windows.Forms.ComboBox()
        Me.DcCombo5 = New System.Windows.Forms.ComboBox()
        Me.DcCombo6 = New System.Windows.Forms.ComboBox()
        Me.DcCombo7 = New System.Windows.Forms.ComboBox()
        Me.DcCombo8 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Titolo
        '
        Me.Titolo.AcceptsReturn = True
        Me.Titolo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Titolo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Titolo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Titolo.Location = New System.Drawing.Point(157, 41)
        Me.Titolo.MaxLength = 0
        Me.Titolo.Name = "Titolo"
        Me.Titolo.ReadOnly = True
        Me.Titolo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Titolo.Size = New System.Drawing.Size(257, 20)
        Me.Titolo.TabIndex = 9
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(535, 289)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(89, 49)
        Me.Command4.TabIndex = 10
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.Location = New System.Drawing.Point(444, 289)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(89, 49)
        Me.Command9.TabIndex = 9
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(6, 259)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(145, 17)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "Altri F.di Debito"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(6, 235)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(145, 17)
        Me.Label17.TabIndex = 21
        Me.Label17.Text = "Altre Rit. Oneri"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(6, 210)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(145, 17)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "C/Inail - Oneri"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(6, 186)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(145, 17)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "C/Inps - Oneri"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(6, 138)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(145, 17)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Debiti v/Inps"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(6, 162)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(145, 17)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Debiti V/inail"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(6, 114)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(145, 17)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Irpef Comunale"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(6, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(145, 17)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Irpef Regionale"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(145, 17)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Tipo"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(6, 66)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(145, 17)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Irpef C/ritenute"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-82, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(801, 29)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Trattamenti Fiscali Contatti"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcCombo0
        '
        Me.DcCombo0.FormattingEnabled = True
        Me.DcCombo0.Location = New System.Drawing.Point(157, 66)
        Me.DcCombo0.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo0.Name = "DcCombo0"
        Me.DcCombo0.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo0.TabIndex = 0
        '
        'DcCombo1
        '
        Me.DcCombo1.FormattingEnabled = True
        Me.DcCombo1.Location = New System.Drawing.Point(157, 90)
        Me.DcCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo1.Name = "DcCombo1"
        Me.DcCombo1.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo1.TabIndex = 1
        '
        'DcCombo2
        '
        Me.DcCombo2.FormattingEnabled = True
        Me.DcCombo2.Location = New System.Drawing.Point(157, 114)
        Me.DcCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo2.Name = "DcCombo2"
        Me.DcCombo2.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo2.TabIndex = 2
        '
        'DcCombo3
        '
        Me.DcCombo3.FormattingEnabled = True
        Me.DcCombo3.Location = New System.Drawing.Point(157, 138)
        Me.DcCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo3.Name = "DcCombo3"
        Me.DcCombo3.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo3.TabIndex = 3
        '
        'DcCombo4
        '
        Me.DcCombo4.FormattingEnabled = True
        Me.DcCombo4.Location = New System.Drawing.Point(157, 162)
        Me.DcCombo4.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo4.Name = "DcCombo4"
        Me.DcCombo4.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo4.TabIndex = 4
        '
        'DcCombo5
        '
        Me.DcCombo5.FormattingEnabled = True
        Me.DcCombo5.Location = New System.Drawing.Point(157, 186)
        Me.DcCombo5.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo5.Name = "DcCombo5"
        Me.DcCombo5.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo5.TabIndex = 5
        '
        'DcCombo6
        '
        Me.DcCombo6.FormattingEnabled = True
        Me.DcCombo6.Location = New System.Drawing.Point(157, 210)
        Me.DcCombo6.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo6.Name = "DcCombo6"
        Me.DcCombo6.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo6.TabIndex = 6
        '
        'DcCombo7
        '
        Me.DcCombo7.FormattingEnabled = True
        Me.DcCombo7.Location = New System.Drawing.Point(157, 234)
        Me.DcCombo7.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo7.Name = "DcCombo7"
        Me.DcCombo7.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo7.TabIndex = 7
        '
        'DcCombo8
        '
        Me.DcCombo8.FormattingEnabled = True
        Me.DcCombo8.Location = New System.Drawing.Point(157, 258)
        Me.DcCombo8.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCombo8.Name = "DcCombo8"
        Me.DcCombo8.Size = New System.Drawing.Size(467, 21)
        Me.DcCombo8.TabIndex = 8
        '
        'TabelleBustePaga
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(637, 345)
        Me.Controls.Add(Me.DcCombo8)
        Me.Controls.Add(Me.DcCombo7)
        Me.Controls.Add(Me.DcCombo6)
        Me.Controls.Add(Me.DcCombo5)
        Me.Controls.Add(Me.DcCombo4)
        Me.Controls.Add(Me.DcCombo3)
        Me.Controls.Add(Me.DcCombo2)
        Me.Controls.Add(Me.DcCombo1)
        Me.Controls.Add(Me.DcCombo0)
        Me.Controls.Add(Me.Titolo)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command9)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(104, 83)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TabelleBustePaga"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
