Partial Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form

    ' InitializeComponent: the controls its code uses, laid out as in ChiusuraPatrimonialiSedeAuto, the form with the same controls.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.DataReg = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.SaldoOng = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.saldoProgetti = New System.Windows.Forms.TextBox()
        Me.Nr_Record = New System.Windows.Forms.TextBox()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.DcSedi = New System.Windows.Forms.ComboBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Check2.Name = "Check2"
        Me.Check2.SetBounds(202, 81, 17, 17)
        Me.Check2.Text = "Check2"
        Me.Check2.Checked = True
        Me.Controls.Add(Me.Check2)
        Me.Command9.Name = "Command9"
        Me.Command9.SetBounds(840, 48, 97, 49)
        Me.Command9.Text = "Command9"
        Me.Controls.Add(Me.Command9)
        Me.Command4.Name = "Command4"
        Me.Command4.SetBounds(1131, 48, 97, 49)
        Me.Command4.Text = "Command4"
        Me.Controls.Add(Me.Command4)
        Me.Command3.Name = "Command3"
        Me.Command3.SetBounds(937, 48, 97, 49)
        Me.Command3.Text = "Command3"
        Me.Controls.Add(Me.Command3)
        Me.Command8.Name = "Command8"
        Me.Command8.SetBounds(1034, 48, 97, 49)
        Me.Command8.Text = "Command8"
        Me.Controls.Add(Me.Command8)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.SetBounds(0, 0, 41, 21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Data.Name = "Data"
        Me.Data.SetBounds(80, 31, 75, 20)
        Me.Controls.Add(Me.Data)
        Me.DataReg.Name = "DataReg"
        Me.DataReg.SetBounds(294, 31, 75, 20)
        Me.Controls.Add(Me.DataReg)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.SetBounds(99, 56, 365, 20)
        Me.Controls.Add(Me.Descrizione)
        Me.SaldoOng.Name = "SaldoOng"
        Me.SaldoOng.SetBounds(432, 79, 97, 20)
        Me.SaldoOng.ReadOnly = True
        Me.Controls.Add(Me.SaldoOng)
        Me.Check1.Name = "Check1"
        Me.Check1.SetBounds(582, 58, 17, 17)
        Me.Check1.Text = "Check1"
        Me.Check1.Visible = False
        Me.Controls.Add(Me.Check1)
        Me.saldoProgetti.Name = "saldoProgetti"
        Me.saldoProgetti.SetBounds(625, 79, 97, 20)
        Me.saldoProgetti.ReadOnly = True
        Me.Controls.Add(Me.saldoProgetti)
        Me.Nr_Record.Name = "Nr_Record"
        Me.Nr_Record.SetBounds(744, 79, 73, 20)
        Me.Nr_Record.ReadOnly = True
        Me.Controls.Add(Me.Nr_Record)
        Me.DcSedi.Name = "DcSedi"
        Me.DcSedi.SetBounds(455, 31, 289, 21)
        Me.Controls.Add(Me.DcSedi)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.SetBounds(9, 104, 1214, 9)
        Me.Controls.Add(Me.ProgressBar1)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.SetBounds(6, 120, 1222, 593)
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.ReadOnly = True
        Me.Controls.Add(Me.DataGrid1)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.SetBounds(10, 723, 200, 21)
        Me.Controls.Add(Me.DataCombo2)
        Me.Label11.Name = "Label11"
        Me.Label11.SetBounds(218, 723, 150, 20)
        Me.Controls.Add(Me.Label11)
        Me.Label10.Name = "Label10"
        Me.Label10.SetBounds(376, 723, 150, 20)
        Me.Controls.Add(Me.Label10)
        Me.Label8.Name = "Label8"
        Me.Label8.SetBounds(8, 120, 337, 17)
        Me.Controls.Add(Me.Label8)
        Me.Label6.Name = "Label6"
        Me.Label6.SetBounds(12, 81, 193, 17)
        Me.Label6.Text = "Use P and L C/Account"
        Me.Controls.Add(Me.Label6)
        Me.Label5.Name = "Label5"
        Me.Label5.SetBounds(383, 34, 66, 15)
        Me.Label5.Text = "Branch"
        Me.Controls.Add(Me.Label5)
        Me.Label9.Name = "Label9"
        Me.Label9.SetBounds(728, 61, 106, 15)
        Me.Label9.Text = "Last Rcd. Number"
        Me.Controls.Add(Me.Label9)
        Me.Label7.Name = "Label7"
        Me.Label7.SetBounds(12, 34, 41, 15)
        Me.Label7.Text = "Date"
        Me.Controls.Add(Me.Label7)
        Me.Label1.Name = "Label1"
        Me.Label1.SetBounds(161, 34, 137, 15)
        Me.Label1.Text = "Record Date"
        Me.Controls.Add(Me.Label1)
        Me.Label2.Name = "Label2"
        Me.Label2.SetBounds(12, 59, 89, 15)
        Me.Label2.Text = "Description"
        Me.Controls.Add(Me.Label2)
        Me.Label3.Name = "Label3"
        Me.Label3.SetBounds(343, 82, 89, 15)
        Me.Label3.Text = "NGO Balance"
        Me.Controls.Add(Me.Label3)
        Me.Label4.Name = "Label4"
        Me.Label4.SetBounds(528, 82, 97, 15)
        Me.Label4.Text = "Balance projects"
        Me.Controls.Add(Me.Label4)
        Me.Label18.Name = "Label18"
        Me.Label18.SetBounds(470, 58, 129, 17)
        Me.Label18.Text = "Exclude NGO Quote"
        Me.Label18.Visible = False
        Me.Controls.Add(Me.Label18)
        Me.Label21.Name = "Label21"
        Me.Label21.SetBounds(-37, 0, 1305, 26)
        Me.Label21.Text = "Closing Balances by Field"
        Me.Controls.Add(Me.Label21)
        Me.ClientSize = New System.Drawing.Size(1283, 759)
        Me.Name = "ChiusuraPatrimonialiCAuto"
        Me.Text = "ChiusuraPatrimonialiCAuto"
        Me.ResumeLayout(False)
    End Sub
End Class
