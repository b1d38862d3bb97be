Partial Class Classificazione_coge

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Category = New System.Windows.Forms.TextBox()
        Me.Number = New System.Windows.Forms.TextBox()
        Me.Number1 = New System.Windows.Forms.TextBox()
        Me.Budgetitem = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Dettagli = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DCQuadroBil = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DcCee = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckCD = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(300, 20)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Chart of Accounts"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Category)
        Me.Frame1.Controls.Add(Me.Number)
        Me.Frame1.Controls.Add(Me.Number1)
        Me.Frame1.Controls.Add(Me.Budgetitem)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.DataCombo1)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Dettagli)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.DCQuadroBil)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.DcCee)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.CheckCD)
        Me.Frame1.Controls.Add(Me.Label20)
        Me.Frame1.Controls.Add(Me.Check1)
        Me.Frame1.Location = New System.Drawing.Point(8, 34)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(980, 146)
        Me.Frame1.TabIndex = 1
        Me.Frame1.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(400, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Ledger          Account         Sub Account"
        '
        'Category
        '
        Me.Category.Location = New System.Drawing.Point(414, 20)
        Me.Category.Name = "Category"
        Me.Category.Size = New System.Drawing.Size(100, 22)
        Me.Category.TabIndex = 3
        '
        'Number
        '
        Me.Number.Location = New System.Drawing.Point(520, 20)
        Me.Number.Name = "Number"
        Me.Number.Size = New System.Drawing.Size(100, 22)
        Me.Number.TabIndex = 4
        '
        'Number1
        '
        Me.Number1.Location = New System.Drawing.Point(626, 20)
        Me.Number1.Name = "Number1"
        Me.Number1.Size = New System.Drawing.Size(100, 22)
        Me.Number1.TabIndex = 5
        '
        'Budgetitem
        '
        Me.Budgetitem.Location = New System.Drawing.Point(732, 20)
        Me.Budgetitem.Name = "Budgetitem"
        Me.Budgetitem.Size = New System.Drawing.Size(150, 22)
        Me.Budgetitem.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(888, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Ledger"
        '
        'DataCombo1
        '
        Me.DataCombo1.Location = New System.Drawing.Point(8, 48)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(300, 24)
        Me.DataCombo1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(314, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Account"
        '
        'DataCombo2
        '
        Me.DataCombo2.Location = New System.Drawing.Point(380, 48)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(300, 24)
        Me.DataCombo2.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(686, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 20)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Sub-Account"
        '
        'Dettagli
        '
        Me.Dettagli.Location = New System.Drawing.Point(8, 78)
        Me.Dettagli.Name = "Dettagli"
        Me.Dettagli.Size = New System.Drawing.Size(500, 22)
        Me.Dettagli.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(514, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Kind"
        '
        'DCQuadroBil
        '
        Me.DCQuadroBil.Location = New System.Drawing.Point(580, 78)
        Me.DCQuadroBil.Name = "DCQuadroBil"
        Me.DCQuadroBil.Size = New System.Drawing.Size(220, 24)
        Me.DCQuadroBil.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(806, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 20)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Classify Cee"
        '
        'DcCee
        '
        Me.DcCee.Location = New System.Drawing.Point(8, 108)
        Me.DcCee.Name = "DcCee"
        Me.DcCee.Size = New System.Drawing.Size(500, 24)
        Me.DcCee.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(514, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 20)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Direct Cost"
        '
        'CheckCD
        '
        Me.CheckCD.Location = New System.Drawing.Point(607, 108)
        Me.CheckCD.Name = "CheckCD"
        Me.CheckCD.Size = New System.Drawing.Size(24, 24)
        Me.CheckCD.TabIndex = 18
        Me.CheckCD.Text = ""
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(637, 108)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(87, 20)
        Me.Label20.TabIndex = 19
        Me.Label20.Text = "Find errors"
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(730, 108)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(24, 24)
        Me.Check1.TabIndex = 20
        Me.Check1.Text = ""
        '
        'Command1
        '
        Me.Command1.Location = New System.Drawing.Point(8, 186)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(150, 30)
        Me.Command1.TabIndex = 21
        Me.Command1.Text = "New"
        '
        'Command4
        '
        Me.Command4.Location = New System.Drawing.Point(164, 186)
        Me.Command4.Name = "Command4"
        Me.Command4.Size = New System.Drawing.Size(150, 30)
        Me.Command4.TabIndex = 22
        Me.Command4.Text = "Save"
        '
        'Command3
        '
        Me.Command3.Location = New System.Drawing.Point(320, 186)
        Me.Command3.Name = "Command3"
        Me.Command3.Size = New System.Drawing.Size(150, 30)
        Me.Command3.TabIndex = 23
        Me.Command3.Text = "Delete"
        '
        'Command2
        '
        Me.Command2.Location = New System.Drawing.Point(476, 186)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(150, 30)
        Me.Command2.TabIndex = 24
        Me.Command2.Text = "DUPLICATE RCD"
        '
        'Command13
        '
        Me.Command13.Location = New System.Drawing.Point(632, 186)
        Me.Command13.Name = "Command13"
        Me.Command13.Size = New System.Drawing.Size(150, 30)
        Me.Command13.TabIndex = 25
        Me.Command13.Text = "Update"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 222)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 18)
        Me.ProgressBar1.TabIndex = 26
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(8, 246)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(980, 300)
        Me.DataGrid1.TabIndex = 27
        Me.DataGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'Classificazione_coge
        '
        Me.ClientSize = New System.Drawing.Size(1000, 556)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command13)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DataGrid1)
        Me.Name = "Classificazione_coge"
        Me.Text = "Chart of Accounts"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
