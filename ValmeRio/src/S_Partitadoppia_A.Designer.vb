Partial Friend Class S_Partitadoppia_A
    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.BadgeAddebitato = New TextBox() With {.Name = "BadgeAddebitato", .Location = New Point(8, 282), .Size = New Size(150, 24)}
        Me.Description = New TextBox() With {.Name = "Description", .Location = New Point(162, 158), .Size = New Size(150, 24)}
        Me.NrPr = New TextBox() With {.Name = "NrPr", .Location = New Point(316, 128), .Size = New Size(150, 24)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(8, 128), .Size = New Size(150, 24)}
        Me.accountE = New TextBox() With {.Name = "accountE", .Location = New Point(778, 188), .Size = New Size(150, 24)}
        Me.account = New TextBox() With {.Name = "account", .Location = New Point(470, 188), .Size = New Size(150, 24)}
        Me.DataCombo4 = New ComboBox() With {.Name = "DataCombo4", .Location = New Point(162, 188), .Size = New Size(150, 24)}
        Me.Command1 = New Button() With {.Name = "Command1", .Location = New Point(8, 314), .Size = New Size(120, 28), .Text = "Registra"}
        Me.DataFattura = New TextBox() With {.Name = "DataFattura", .Location = New Point(778, 158), .Size = New Size(150, 24)}
        Me.NumeroFattura = New TextBox() With {.Name = "NumeroFattura", .Location = New Point(470, 158), .Size = New Size(150, 24)}
        Me.Ref_Nr = New TextBox() With {.Name = "Ref_Nr", .Location = New Point(624, 128), .Size = New Size(150, 24)}
        Me.ComboSedeAmm = New ComboBox() With {.Name = "ComboSedeAmm", .Location = New Point(778, 68), .Size = New Size(150, 24)}
        Me.ComboSede = New ComboBox() With {.Name = "ComboSede", .Location = New Point(470, 68), .Size = New Size(150, 24)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(470, 218), .Size = New Size(150, 24)}
        Me.DcProgetto = New ComboBox() With {.Name = "DcProgetto", .Location = New Point(162, 68), .Size = New Size(150, 24)}
        Me.Conto_Addebitato = New TextBox() With {.Name = "Conto_Addebitato", .Location = New Point(162, 38), .Size = New Size(150, 24)}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(624, 68), .Size = New Size(150, 24)}
        Me.ComboLingua = New ComboBox() With {.Name = "ComboLingua", .Location = New Point(316, 282), .Size = New Size(150, 24)}
        Me.SedeAmm = New TextBox() With {.Name = "SedeAmm", .Location = New Point(624, 282), .Size = New Size(150, 24)}
        Me.CodiceValuta = New TextBox() With {.Name = "CodiceValuta", .Location = New Point(162, 282), .Size = New Size(150, 24)}
        Me.passaggio = New TextBox() With {.Name = "passaggio", .Location = New Point(470, 282), .Size = New Size(150, 24)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(624, 248), .Size = New Size(120, 28)}
        Me.Option12 = New RadioButton() With {.Name = "Option12", .Location = New Point(778, 98), .Size = New Size(150, 24)}
        Me.Option11 = New RadioButton() With {.Name = "Option11", .Location = New Point(316, 248), .Size = New Size(150, 24)}
        Me.Option10 = New RadioButton() With {.Name = "Option10", .Location = New Point(162, 248), .Size = New Size(150, 24)}
        Me.Saldo1 = New TextBox() With {.Name = "Saldo1", .Location = New Point(470, 98), .Size = New Size(150, 24)}
        Me.DataCombo2 = New ComboBox() With {.Name = "DataCombo2", .Location = New Point(162, 128), .Size = New Size(150, 24)}
        Me.DCBItem = New ComboBox() With {.Name = "DCBItem", .Location = New Point(162, 98), .Size = New Size(150, 24)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(8, 248), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(624, 98), .Size = New Size(150, 24)}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(470, 248), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(8, 98), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(316, 98), .Size = New Size(150, 24)}
        Me.Frame1 = New GroupBox() With {.Name = "Frame1", .Location = New Point(8, 350), .Size = New Size(984, 40)}
        Me.Data = New TextBox() With {.Name = "Data", .Location = New Point(470, 38), .Size = New Size(150, 24)}
        Me.Data_report = New TextBox() With {.Name = "Data_report", .Location = New Point(778, 38), .Size = New Size(150, 24)}
        Me.Nr_record = New TextBox() With {.Name = "Nr_record", .Location = New Point(316, 218), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(316, 38), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(624, 38), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(162, 218), .Size = New Size(150, 24)}
        Me.Frame2 = New GroupBox() With {.Name = "Frame2", .Location = New Point(8, 398), .Size = New Size(984, 40)}
        Me.Command4 = New Button() With {.Name = "Command4", .Location = New Point(132, 314), .Size = New Size(120, 28), .Text = "Chiudi"}
        Me.Label19 = New Label() With {.Name = "Label19", .Location = New Point(624, 158), .Size = New Size(150, 24)}
        Me.Label18 = New Label() With {.Name = "Label18", .Location = New Point(316, 158), .Size = New Size(150, 24)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(8, 218), .Size = New Size(150, 24)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(624, 188), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(8, 38), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(316, 188), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(8, 188), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(8, 158), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(470, 128), .Size = New Size(150, 24)}
        Me.Frame4 = New GroupBox() With {.Name = "Frame4", .Location = New Point(8, 446), .Size = New Size(984, 40)}
        Me.Label22 = New Label() With {.Name = "Label22", .Location = New Point(316, 68), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(8, 68), .Size = New Size(150, 24)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(8, 8), .Size = New Size(984, 24)}
        Me.ClientSize = New Size(1000, 498)
        Me.Controls.Add(Me.BadgeAddebitato)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.NrPr)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.accountE)
        Me.Controls.Add(Me.account)
        Me.Controls.Add(Me.DataCombo4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.DataFattura)
        Me.Controls.Add(Me.NumeroFattura)
        Me.Controls.Add(Me.Ref_Nr)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.Conto_Addebitato)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.SedeAmm)
        Me.Controls.Add(Me.CodiceValuta)
        Me.Controls.Add(Me.passaggio)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Saldo1)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Data)
        Me.Controls.Add(Me.Data_report)
        Me.Controls.Add(Me.Nr_record)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label21)
        Me.Name = "S_Partitadoppia_A"
        Me.Text = "Book-Keeping"
    End Sub
End Class
