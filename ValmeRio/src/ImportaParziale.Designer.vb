<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImportaParziale

    Public WithEvents Command4 As Button

    Private Sub InitializeComponent()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Comunica = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGridD = New System.Windows.Forms.DataGridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.DataGridP = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ButtonRates = New System.Windows.Forms.Button()
        Me.DataGridTFV = New System.Windows.Forms.DataGridView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.DataGridTFE = New System.Windows.Forms.DataGridView()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(60, 20)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Import"
        '
        'Comunica
        '
        Me.Comunica.Location = New System.Drawing.Point(74, 8)
        Me.Comunica.Name = "Comunica"
        Me.Comunica.Size = New System.Drawing.Size(400, 22)
        Me.Comunica.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(480, 8)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 18)
        Me.ProgressBar1.TabIndex = 2
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(8, 36)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(1080, 606)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Command10)
        Me.TabPage1.Controls.Add(Me.Command11)
        Me.TabPage1.Controls.Add(Me.Command1)
        Me.TabPage1.Controls.Add(Me.Command2)
        Me.TabPage1.Controls.Add(Me.Command3)
        Me.TabPage1.Controls.Add(Me.Command5)
        Me.TabPage1.Controls.Add(Me.Command6)
        Me.TabPage1.Controls.Add(Me.Command7)
        Me.TabPage1.Controls.Add(Me.Command8)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.Command9)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.Label51)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.DataGrid1)
        Me.TabPage1.Controls.Add(Me.DataGridD)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(1072, 576)
        Me.TabPage1.TabIndex = 4
        Me.TabPage1.Text = "Import"
        '
        'Command10
        '
        Me.Command10.Location = New System.Drawing.Point(8, 8)
        Me.Command10.Name = "Command10"
        Me.Command10.Size = New System.Drawing.Size(150, 30)
        Me.Command10.TabIndex = 5
        Me.Command10.Text = "Budgets"
        '
        'Command11
        '
        Me.Command11.Location = New System.Drawing.Point(164, 8)
        Me.Command11.Name = "Command11"
        Me.Command11.Size = New System.Drawing.Size(150, 30)
        Me.Command11.TabIndex = 6
        Me.Command11.Text = "Basic Tables"
        '
        'Command1
        '
        Me.Command1.Location = New System.Drawing.Point(320, 8)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(150, 30)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "Planning"
        '
        'Command2
        '
        Me.Command2.Location = New System.Drawing.Point(476, 8)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(150, 30)
        Me.Command2.TabIndex = 8
        Me.Command2.Text = "Projects"
        '
        'Command3
        '
        Me.Command3.Location = New System.Drawing.Point(632, 8)
        Me.Command3.Name = "Command3"
        Me.Command3.Size = New System.Drawing.Size(150, 30)
        Me.Command3.TabIndex = 9
        Me.Command3.Text = "Book-Keeping"
        '
        'Command5
        '
        Me.Command5.Location = New System.Drawing.Point(788, 8)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(150, 30)
        Me.Command5.TabIndex = 10
        Me.Command5.Text = "Currencies"
        '
        'Command6
        '
        Me.Command6.Location = New System.Drawing.Point(8, 44)
        Me.Command6.Name = "Command6"
        Me.Command6.Size = New System.Drawing.Size(150, 30)
        Me.Command6.TabIndex = 11
        Me.Command6.Text = "Budget Lines"
        '
        'Command7
        '
        Me.Command7.Location = New System.Drawing.Point(164, 44)
        Me.Command7.Name = "Command7"
        Me.Command7.Size = New System.Drawing.Size(150, 30)
        Me.Command7.TabIndex = 12
        Me.Command7.Text = "Countries / Towns"
        '
        'Command8
        '
        Me.Command8.Location = New System.Drawing.Point(320, 44)
        Me.Command8.Name = "Command8"
        Me.Command8.Size = New System.Drawing.Size(150, 30)
        Me.Command8.TabIndex = 13
        Me.Command8.Text = "Deb/Creditors"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(476, 44)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 30)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "Deb/Creditors"
        '
        'Command9
        '
        Me.Command9.Location = New System.Drawing.Point(632, 44)
        Me.Command9.Name = "Command9"
        Me.Command9.Size = New System.Drawing.Size(150, 30)
        Me.Command9.TabIndex = 15
        Me.Command9.Text = "All"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(788, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 30)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Close periods"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(944, 44)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(24, 24)
        Me.CheckBox1.TabIndex = 17
        Me.CheckBox1.Text = ""
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(8, 80)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(300, 20)
        Me.Label51.TabIndex = 18
        Me.Label51.Text = "Projects - Loco is Prevalent"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(314, 80)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(150, 30)
        Me.Button3.TabIndex = 19
        Me.Button3.Text = "Exchange Rates"
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(8, 116)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(1052, 220)
        Me.DataGrid1.TabIndex = 20
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'DataGridD
        '
        Me.DataGridD.Location = New System.Drawing.Point(8, 342)
        Me.DataGridD.Name = "DataGridD"
        Me.DataGridD.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridD.TabIndex = 21
        Me.DataGridD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Button4)
        Me.TabPage4.Controls.Add(Me.Button5)
        Me.TabPage4.Controls.Add(Me.DataGridP)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1072, 576)
        Me.TabPage4.TabIndex = 22
        Me.TabPage4.Text = "Exchange Rate Parameters"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 8)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(192, 30)
        Me.Button4.TabIndex = 23
        Me.Button4.Text = "Exchange Rate Parameters"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(206, 8)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(171, 30)
        Me.Button5.TabIndex = 24
        Me.Button5.Text = "Fixed Rate Parameters"
        '
        'DataGridP
        '
        Me.DataGridP.Location = New System.Drawing.Point(8, 44)
        Me.DataGridP.Name = "DataGridP"
        Me.DataGridP.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridP.TabIndex = 25
        Me.DataGridP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ButtonRates)
        Me.TabPage2.Controls.Add(Me.DataGridTFV)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(1072, 576)
        Me.TabPage2.TabIndex = 26
        Me.TabPage2.Text = "Fixed Rate"
        '
        'ButtonRates
        '
        Me.ButtonRates.Location = New System.Drawing.Point(8, 8)
        Me.ButtonRates.Name = "ButtonRates"
        Me.ButtonRates.Size = New System.Drawing.Size(150, 30)
        Me.ButtonRates.TabIndex = 27
        Me.ButtonRates.Text = "Fixed Rates"
        '
        'DataGridTFV
        '
        Me.DataGridTFV.Location = New System.Drawing.Point(8, 44)
        Me.DataGridTFV.Name = "DataGridTFV"
        Me.DataGridTFV.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridTFV.TabIndex = 28
        Me.DataGridTFV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button6)
        Me.TabPage3.Controls.Add(Me.Button7)
        Me.TabPage3.Controls.Add(Me.DataGridTFE)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1072, 576)
        Me.TabPage3.TabIndex = 29
        Me.TabPage3.Text = "Fixed Rate To Euro"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(150, 30)
        Me.Button6.TabIndex = 30
        Me.Button6.Text = "Exchange Rates"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(164, 8)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(150, 30)
        Me.Button7.TabIndex = 31
        Me.Button7.Text = "Parameters To Euro"
        '
        'DataGridTFE
        '
        Me.DataGridTFE.Location = New System.Drawing.Point(8, 44)
        Me.DataGridTFE.Name = "DataGridTFE"
        Me.DataGridTFE.Size = New System.Drawing.Size(1052, 220)
        Me.DataGridTFE.TabIndex = 32
        Me.DataGridTFE.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'Command4
        '
        Me.Command4.Location = New System.Drawing.Point(8, 648)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(150, 30)
        Me.Command4.TabIndex = 33
        Me.Command4.Text = "Exit"
        '
        'ImportaParziale
        '
        Me.ClientSize = New System.Drawing.Size(1100, 688)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Comunica)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Command4)
        Me.Name = "ImportaParziale"
        Me.Text = "Import"
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
