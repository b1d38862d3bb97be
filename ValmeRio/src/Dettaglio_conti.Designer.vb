Partial Class Dettaglio_conti

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DCTipoConto = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DCConti = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Number = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Contoreport = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Nomeconto = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Category1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.UnMisura = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Quant = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Price = New System.Windows.Forms.TextBox()
        Me.rcdcount = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command100 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.T1 = New System.Windows.Forms.TextBox()
        Me.Dt1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.T2 = New System.Windows.Forms.TextBox()
        Me.Dt2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.T3 = New System.Windows.Forms.TextBox()
        Me.Dt3 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.T4 = New System.Windows.Forms.TextBox()
        Me.Dt4 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.T5 = New System.Windows.Forms.TextBox()
        Me.Dt5 = New System.Windows.Forms.TextBox()
        Me.Titolo = New System.Windows.Forms.TextBox()
        Me.Category = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 8)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(500, 20)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Creation/Amend  Detail B/Lines for projects"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(514, 8)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 18)
        Me.ProgressBar1.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 34)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(1080, 536)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.DCTipoConto)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.DCConti)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Number)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Contoreport)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Nomeconto)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Category1)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.UnMisura)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Quant)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Price)
        Me.TabPage1.Controls.Add(Me.rcdcount)
        Me.TabPage1.Controls.Add(Me.Command3)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.Command5)
        Me.TabPage1.Controls.Add(Me.Command100)
        Me.TabPage1.Controls.Add(Me.DataGrid1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(1072, 506)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Budget Lines"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Category"
        '
        'DCTipoConto
        '
        Me.DCTipoConto.Location = New System.Drawing.Point(80, 8)
        Me.DCTipoConto.Name = "DCTipoConto"
        Me.DCTipoConto.Size = New System.Drawing.Size(300, 24)
        Me.DCTipoConto.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(386, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(129, 20)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Chart of Accounts"
        '
        'DCConti
        '
        Me.DCConti.Location = New System.Drawing.Point(521, 8)
        Me.DCConti.Name = "DCConti"
        Me.DCConti.Size = New System.Drawing.Size(400, 24)
        Me.DCConti.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(927, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Level"
        '
        'Number
        '
        Me.Number.Location = New System.Drawing.Point(8, 38)
        Me.Number.Name = "Number"
        Me.Number.Size = New System.Drawing.Size(100, 22)
        Me.Number.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(114, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 20)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "B.Lines"
        '
        'Contoreport
        '
        Me.Contoreport.Location = New System.Drawing.Point(180, 38)
        Me.Contoreport.Name = "Contoreport"
        Me.Contoreport.Size = New System.Drawing.Size(150, 22)
        Me.Contoreport.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(336, 38)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 20)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Description"
        '
        'Nomeconto
        '
        Me.Nomeconto.Location = New System.Drawing.Point(429, 38)
        Me.Nomeconto.Name = "Nomeconto"
        Me.Nomeconto.Size = New System.Drawing.Size(500, 22)
        Me.Nomeconto.TabIndex = 13
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(935, 38)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 20)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Category"
        '
        'Category1
        '
        Me.Category1.Location = New System.Drawing.Point(8, 66)
        Me.Category1.Name = "Category1"
        Me.Category1.Size = New System.Drawing.Size(300, 22)
        Me.Category1.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(314, 66)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(129, 20)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Unit of measuram."
        '
        'UnMisura
        '
        Me.UnMisura.Location = New System.Drawing.Point(449, 66)
        Me.UnMisura.Name = "UnMisura"
        Me.UnMisura.Size = New System.Drawing.Size(80, 22)
        Me.UnMisura.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(535, 66)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(66, 20)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Quantity"
        '
        'Quant
        '
        Me.Quant.Location = New System.Drawing.Point(607, 66)
        Me.Quant.Name = "Quant"
        Me.Quant.Size = New System.Drawing.Size(80, 22)
        Me.Quant.TabIndex = 19
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(693, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 20)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Price"
        '
        'Price
        '
        Me.Price.Location = New System.Drawing.Point(759, 66)
        Me.Price.Name = "Price"
        Me.Price.Size = New System.Drawing.Size(100, 22)
        Me.Price.TabIndex = 21
        '
        'rcdcount
        '
        Me.rcdcount.Location = New System.Drawing.Point(865, 66)
        Me.rcdcount.Name = "rcdcount"
        Me.rcdcount.Size = New System.Drawing.Size(60, 22)
        Me.rcdcount.TabIndex = 22
        '
        'Command3
        '
        Me.Command3.Location = New System.Drawing.Point(8, 94)
        Me.Command3.Name = "Command3"
        Me.Command3.Size = New System.Drawing.Size(150, 30)
        Me.Command3.TabIndex = 23
        Me.Command3.Text = "New"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(164, 94)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 30)
        Me.Button1.TabIndex = 24
        Me.Button1.Text = "Save"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(320, 94)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 30)
        Me.Button2.TabIndex = 25
        Me.Button2.Text = "Delete"
        '
        'Command5
        '
        Me.Command5.Location = New System.Drawing.Point(476, 94)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(150, 30)
        Me.Command5.TabIndex = 26
        Me.Command5.Text = "View"
        '
        'Command100
        '
        Me.Command100.Location = New System.Drawing.Point(632, 94)
        Me.Command100.Name = "Command100"
        Me.Command100.Size = New System.Drawing.Size(150, 30)
        Me.Command100.TabIndex = 27
        Me.Command100.Text = "Refresh"
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(8, 130)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(1052, 300)
        Me.DataGrid1.TabIndex = 28
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.T1)
        Me.TabPage2.Controls.Add(Me.Dt1)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.T2)
        Me.TabPage2.Controls.Add(Me.Dt2)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.T3)
        Me.TabPage2.Controls.Add(Me.Dt3)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.T4)
        Me.TabPage2.Controls.Add(Me.Dt4)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.T5)
        Me.TabPage2.Controls.Add(Me.Dt5)
        Me.TabPage2.Controls.Add(Me.Titolo)
        Me.TabPage2.Controls.Add(Me.Category)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.Button4)
        Me.TabPage2.Controls.Add(Me.Button7)
        Me.TabPage2.Controls.Add(Me.Button5)
        Me.TabPage2.Controls.Add(Me.Button6)
        Me.TabPage2.Controls.Add(Me.Button8)
        Me.TabPage2.Controls.Add(Me.DataGrid2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(1072, 506)
        Me.TabPage2.TabIndex = 29
        Me.TabPage2.Text = "Titles"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 20)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "1st Title"
        '
        'T1
        '
        Me.T1.Location = New System.Drawing.Point(87, 8)
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(120, 22)
        Me.T1.TabIndex = 31
        '
        'Dt1
        '
        Me.Dt1.Location = New System.Drawing.Point(213, 8)
        Me.Dt1.Name = "Dt1"
        Me.Dt1.Size = New System.Drawing.Size(400, 22)
        Me.Dt1.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(619, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Title"
        '
        'T2
        '
        Me.T2.Location = New System.Drawing.Point(685, 8)
        Me.T2.Name = "T2"
        Me.T2.Size = New System.Drawing.Size(120, 22)
        Me.T2.TabIndex = 34
        '
        'Dt2
        '
        Me.Dt2.Location = New System.Drawing.Point(8, 36)
        Me.Dt2.Name = "Dt2"
        Me.Dt2.Size = New System.Drawing.Size(400, 22)
        Me.Dt2.TabIndex = 35
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(414, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Title"
        '
        'T3
        '
        Me.T3.Location = New System.Drawing.Point(480, 36)
        Me.T3.Name = "T3"
        Me.T3.Size = New System.Drawing.Size(120, 22)
        Me.T3.TabIndex = 37
        '
        'Dt3
        '
        Me.Dt3.Location = New System.Drawing.Point(606, 36)
        Me.Dt3.Name = "Dt3"
        Me.Dt3.Size = New System.Drawing.Size(400, 22)
        Me.Dt3.TabIndex = 38
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 64)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 20)
        Me.Label13.TabIndex = 39
        Me.Label13.Text = "Title"
        '
        'T4
        '
        Me.T4.Location = New System.Drawing.Point(74, 64)
        Me.T4.Name = "T4"
        Me.T4.Size = New System.Drawing.Size(120, 22)
        Me.T4.TabIndex = 40
        '
        'Dt4
        '
        Me.Dt4.Location = New System.Drawing.Point(200, 64)
        Me.Dt4.Name = "Dt4"
        Me.Dt4.Size = New System.Drawing.Size(400, 22)
        Me.Dt4.TabIndex = 41
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(606, 64)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 20)
        Me.Label14.TabIndex = 42
        Me.Label14.Text = "Title"
        '
        'T5
        '
        Me.T5.Location = New System.Drawing.Point(672, 64)
        Me.T5.Name = "T5"
        Me.T5.Size = New System.Drawing.Size(120, 22)
        Me.T5.TabIndex = 43
        '
        'Dt5
        '
        Me.Dt5.Location = New System.Drawing.Point(8, 92)
        Me.Dt5.Name = "Dt5"
        Me.Dt5.Size = New System.Drawing.Size(400, 22)
        Me.Dt5.TabIndex = 44
        '
        'Titolo
        '
        Me.Titolo.Location = New System.Drawing.Point(414, 92)
        Me.Titolo.Name = "Titolo"
        Me.Titolo.Size = New System.Drawing.Size(400, 22)
        Me.Titolo.TabIndex = 45
        '
        'Category
        '
        Me.Category.Location = New System.Drawing.Point(8, 120)
        Me.Category.Name = "Category"
        Me.Category.Size = New System.Drawing.Size(300, 22)
        Me.Category.TabIndex = 46
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(314, 120)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(150, 30)
        Me.Button3.TabIndex = 47
        Me.Button3.Text = "Clear"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(470, 120)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(150, 30)
        Me.Button4.TabIndex = 48
        Me.Button4.Text = "New"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(626, 120)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(150, 30)
        Me.Button7.TabIndex = 49
        Me.Button7.Text = "Save"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(782, 120)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(150, 30)
        Me.Button5.TabIndex = 50
        Me.Button5.Text = "Delete"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 156)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(150, 30)
        Me.Button6.TabIndex = 51
        Me.Button6.Text = "Clear"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(164, 156)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(164, 30)
        Me.Button8.TabIndex = 52
        Me.Button8.Text = "Delete Unused Titles"
        '
        'DataGrid2
        '
        Me.DataGrid2.Location = New System.Drawing.Point(8, 192)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.Size = New System.Drawing.Size(1052, 300)
        Me.DataGrid2.TabIndex = 53
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'Command2
        '
        Me.Command2.Location = New System.Drawing.Point(8, 576)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(150, 30)
        Me.Command2.TabIndex = 54
        Me.Command2.Text = "Exit"
        '
        'Dettaglio_conti
        '
        Me.ClientSize = New System.Drawing.Size(1100, 616)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Command2)
        Me.Name = "Dettaglio_conti"
        Me.Text = "Budget Lines"
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
