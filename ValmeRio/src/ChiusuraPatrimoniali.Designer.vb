Partial Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

    ' InitializeComponent: the controls its code uses, laid out in rows.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command24 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Nr_RecordT = New System.Windows.Forms.TextBox()
        Me.saldoProgetti = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.SaldoOng = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.DataReg = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.SetBounds(10, 10, 120, 20)
        Me.Controls.Add(Me.TextBox1)
        Me.Label12.Name = "Label12"
        Me.Label12.SetBounds(138, 10, 150, 20)
        Me.Controls.Add(Me.Label12)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.SetBounds(454, 10, 200, 21)
        Me.Controls.Add(Me.DCSede)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.SetBounds(454, 217, 200, 21)
        Me.Controls.Add(Me.DcProgettoL)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(376, 37, 200, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Check2.Name = "Check2"
        Me.Check2.SetBounds(584, 37, 180, 20)
        Me.Check2.Text = "Check2"
        Me.Controls.Add(Me.Check2)
        Me.Command10.Name = "Command10"
        Me.Command10.SetBounds(772, 37, 150, 30)
        Me.Controls.Add(Me.Command10)
        Me.Command9.Name = "Command9"
        Me.Command9.SetBounds(10, 73, 150, 30)
        Me.Controls.Add(Me.Command9)
        Me.Command24.Name = "Command24"
        Me.Command24.SetBounds(168, 73, 150, 30)
        Me.Command24.Text = "Command24"
        Me.Controls.Add(Me.Command24)
        Me.Command2.Name = "Command2"
        Me.Command2.SetBounds(326, 73, 150, 30)
        Me.Command2.Text = "Command2"
        Me.Controls.Add(Me.Command2)
        Me.Command7.Name = "Command7"
        Me.Command7.SetBounds(484, 73, 150, 30)
        Me.Command7.Text = "Command7"
        Me.Controls.Add(Me.Command7)
        Me.Command1.Name = "Command1"
        Me.Command1.SetBounds(642, 73, 150, 30)
        Me.Command1.Text = "Command1"
        Me.Controls.Add(Me.Command1)
        Me.Nr_RecordT.Name = "Nr_RecordT"
        Me.Nr_RecordT.SetBounds(168, 109, 120, 20)
        Me.Controls.Add(Me.Nr_RecordT)
        Me.saldoProgetti.Name = "saldoProgetti"
        Me.saldoProgetti.SetBounds(454, 109, 120, 20)
        Me.Controls.Add(Me.saldoProgetti)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(582, 109, 180, 20)
        Me.Check1.Text = "Check1"
        Me.Controls.Add(Me.Check1)
        Me.Command8.Name = "Command8"
        Me.Command8.SetBounds(770, 109, 150, 30)
        Me.Command8.Text = "Command8"
        Me.Controls.Add(Me.Command8)
        Me.Command6.Name = "Command6"
        Me.Command6.SetBounds(10, 145, 150, 30)
        Me.Command6.Text = "Command6"
        Me.Controls.Add(Me.Command6)
        Me.Command5.Name = "Command5"
        Me.Command5.SetBounds(168, 145, 150, 30)
        Me.Command5.Text = "Command5"
        Me.Controls.Add(Me.Command5)
        Me.Command3.Name = "Command3"
        Me.Command3.SetBounds(326, 145, 150, 30)
        Me.Command3.Text = "Command3"
        Me.Controls.Add(Me.Command3)
        Me.SaldoOng.Name = "SaldoOng"
        Me.SaldoOng.SetBounds(642, 145, 120, 20)
        Me.Controls.Add(Me.SaldoOng)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.SetBounds(168, 181, 120, 20)
        Me.Controls.Add(Me.Descrizione)
        Me.DataReg.Name = "DataReg"
        Me.DataReg.SetBounds(454, 181, 120, 20)
        Me.Controls.Add(Me.DataReg)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(582, 181, 150, 30)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Data.Name = "Data"
        Me.Data.SetBounds(168, 217, 120, 20)
        Me.Controls.Add(Me.Data)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.SetBounds(10, 270, 980, 16)
        Me.Controls.Add(Me.ProgressBar1)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(168, 37, 200, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.SetBounds(10, 292, 980, 200)
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.ReadOnly = True
        Me.Controls.Add(Me.DataGrid1)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.SetBounds(10, 498, 980, 200)
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.ReadOnly = True
        Me.Controls.Add(Me.DataGrid2)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(662, 217, 150, 20)
        Me.Controls.Add(Me.Label6)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(296, 10, 150, 20)
        Me.Controls.Add(Me.Label8)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(820, 217, 150, 20)
        Me.Controls.Add(Me.Label18)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(10, 37, 150, 20)
        Me.Controls.Add(Me.Label5)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(296, 109, 150, 20)
        Me.Controls.Add(Me.Label4)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(484, 145, 150, 20)
        Me.Controls.Add(Me.Label3)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(10, 181, 150, 20)
        Me.Controls.Add(Me.Label2)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(296, 181, 150, 20)
        Me.Controls.Add(Me.Label1)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(10, 217, 150, 20)
        Me.Controls.Add(Me.Label7)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(10, 109, 150, 20)
        Me.Controls.Add(Me.Label9)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(296, 217, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(10, 244, 150, 20)
        Me.Controls.Add(Me.Label21)
        Me.ClientSize = New System.Drawing.Size(1005, 713)
        Me.Name = "ChiusuraPatrimoniali"
        Me.Text = "ChiusuraPatrimoniali"
        Me.ResumeLayout(False)
    End Sub
End Class
