<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Dialog

    Public WithEvents Command2 As Button
    Public WithEvents Command3 As Button
    Public WithEvents Command4 As Button
    Public WithEvents Command5 As Button
    Public WithEvents Command6 As Button
    Public WithEvents Command7 As Button

    Private Sub InitializeComponent()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.Location = New System.Drawing.Point(8, 8)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(150, 30)
        Me.Command2.TabIndex = 0
        Me.Command2.Text = "English"
        '
        'Command5
        '
        Me.Command5.Location = New System.Drawing.Point(164, 8)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(150, 30)
        Me.Command5.TabIndex = 1
        Me.Command5.Text = "Español"
        '
        'Command6
        '
        Me.Command6.Location = New System.Drawing.Point(320, 8)
        Me.Command6.Name = "Command6"
        Me.Command6.Size = New System.Drawing.Size(150, 30)
        Me.Command6.TabIndex = 2
        Me.Command6.Text = "Français"
        '
        'Command3
        '
        Me.Command3.Location = New System.Drawing.Point(8, 44)
        Me.Command3.Name = "Command3"
        Me.Command3.Size = New System.Drawing.Size(150, 30)
        Me.Command3.TabIndex = 3
        Me.Command3.Text = "Português"
        '
        'Command7
        '
        Me.Command7.Location = New System.Drawing.Point(164, 44)
        Me.Command7.Name = "Command7"
        Me.Command7.Size = New System.Drawing.Size(150, 30)
        Me.Command7.TabIndex = 4
        Me.Command7.Text = "Deutsch"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 80)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(470, 18)
        Me.ProgressBar1.TabIndex = 5
        '
        'Command4
        '
        Me.Command4.Location = New System.Drawing.Point(8, 104)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(150, 30)
        Me.Command4.TabIndex = 6
        Me.Command4.Text = "Close"
        '
        'Dialog
        '
        Me.ClientSize = New System.Drawing.Size(500, 144)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Command4)
        Me.Name = "Dialog"
        Me.Text = "Select Language"
        Me.ResumeLayout(False)
    End Sub
End Class
