Partial Friend Class Movimenti_contoImport
    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.CommonDialog1 = New OpenFileDialog()
        Me.CommonDialog1Save = New SaveFileDialog()
        Me.CommonDialog1Print = New PrintDialog()
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(8, 292), .Size = New Size(984, 400)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(470, 92), .Size = New Size(150, 24)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(316, 64), .Size = New Size(150, 24)}
        Me.ComboLingua = New ComboBox() With {.Name = "ComboLingua", .Location = New Point(778, 64), .Size = New Size(150, 24)}
        Me.SRend = New TextBox() With {.Name = "SRend", .Location = New Point(316, 148), .Size = New Size(150, 24)}
        Me.Perc = New TextBox() With {.Name = "Perc", .Location = New Point(470, 120), .Size = New Size(150, 24)}
        Me.Option10 = New RadioButton() With {.Name = "Option10", .Location = New Point(316, 176), .Size = New Size(150, 24)}
        Me.Option11 = New RadioButton() With {.Name = "Option11", .Location = New Point(470, 176), .Size = New Size(150, 24)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(778, 148), .Size = New Size(150, 24)}
        Me.Rendiconto = New TextBox() With {.Name = "Rendiconto", .Location = New Point(624, 120), .Size = New Size(150, 24)}
        Me.Check4 = New CheckBox() With {.Name = "Check4", .Location = New Point(162, 176), .Size = New Size(150, 24)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(8, 176), .Size = New Size(150, 24)}
        Me.Text1 = New TextBox() With {.Name = "Text1", .Location = New Point(470, 148), .Size = New Size(150, 24)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(162, 92), .Size = New Size(150, 24)}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(316, 92), .Size = New Size(150, 24)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(624, 148), .Size = New Size(150, 24)}
        Me.Descrizione = New TextBox() With {.Name = "Descrizione", .Location = New Point(624, 92), .Size = New Size(150, 24)}
        Me.Europrelievi = New TextBox() With {.Name = "Europrelievi", .Location = New Point(778, 92), .Size = New Size(150, 24)}
        Me.Numero = New TextBox() With {.Name = "Numero", .Location = New Point(316, 120), .Size = New Size(150, 24)}
        Me.figlio = New TextBox() With {.Name = "figlio", .Location = New Point(8, 120), .Size = New Size(150, 24)}
        Me.S_budget = New TextBox() With {.Name = "S_budget", .Location = New Point(778, 120), .Size = New Size(150, 24)}
        Me.Command1 = New Button() With {.Name = "Command1", .Location = New Point(8, 208), .Size = New Size(120, 28)}
        Me.Command18 = New Button() With {.Name = "Command18", .Location = New Point(132, 208), .Size = New Size(120, 28)}
        Me.s_euro = New TextBox() With {.Name = "s_euro", .Location = New Point(8, 148), .Size = New Size(150, 24)}
        Me.s_locale = New TextBox() With {.Name = "s_locale", .Location = New Point(162, 148), .Size = New Size(150, 24)}
        Me.Idconto = New TextBox() With {.Name = "Idconto", .Location = New Point(162, 120), .Size = New Size(150, 24)}
        Me.DataCombo2 = New ComboBox() With {.Name = "DataCombo2", .Location = New Point(8, 92), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(470, 36), .Size = New Size(150, 24)}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(470, 64), .Size = New Size(150, 24)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(624, 64), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(8, 36), .Size = New Size(150, 24)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(162, 64), .Size = New Size(150, 24)}
        Me.Label13 = New Label() With {.Name = "Label13", .Location = New Point(8, 64), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(778, 36), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(316, 8), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(162, 8), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(470, 8), .Size = New Size(150, 24)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(624, 36), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(316, 36), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(8, 8), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(778, 8), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(162, 36), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(624, 8), .Size = New Size(150, 24)}
        Me.Frame1 = New GroupBox() With {.Name = "Frame1", .Location = New Point(8, 244), .Size = New Size(984, 40)}
        Me.ClientSize = New Size(1000, 704)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.SRend)
        Me.Controls.Add(Me.Perc)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Rendiconto)
        Me.Controls.Add(Me.Check4)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.Europrelievi)
        Me.Controls.Add(Me.Numero)
        Me.Controls.Add(Me.figlio)
        Me.Controls.Add(Me.S_budget)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.s_euro)
        Me.Controls.Add(Me.s_locale)
        Me.Controls.Add(Me.Idconto)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Frame1)
        Me.Name = "Movimenti_contoImport"
        Me.Text = "Account"
    End Sub
End Class
