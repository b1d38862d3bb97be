Partial Friend Class PercipientiCorrezione_14
    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.DataGrid1 = New DataGridView() With {.Name = "DataGrid1", .Location = New Point(8, 442), .Size = New Size(984, 400)}
        Me.DCBItem = New ComboBox() With {.Name = "DCBItem", .Location = New Point(162, 158), .Size = New Size(150, 24)}
        Me.DataPercipienti = New TextBox() With {.Name = "DataPercipienti", .Location = New Point(470, 38), .Size = New Size(150, 24)}
        Me.DataFattura = New TextBox() With {.Name = "DataFattura", .Location = New Point(470, 98), .Size = New Size(150, 24)}
        Me.ComboSedeAmm = New ComboBox() With {.Name = "ComboSedeAmm", .Location = New Point(778, 68), .Size = New Size(150, 24)}
        Me.ComboSede = New ComboBox() With {.Name = "ComboSede", .Location = New Point(470, 68), .Size = New Size(150, 24)}
        Me.DcProgetto = New ComboBox() With {.Name = "DcProgetto", .Location = New Point(162, 68), .Size = New Size(150, 24)}
        Me.DcRitenuta = New ComboBox() With {.Name = "DcRitenuta", .Location = New Point(162, 188), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(8, 278), .Size = New Size(150, 24)}
        Me.Description = New TextBox() With {.Name = "Description", .Location = New Point(162, 128), .Size = New Size(150, 24)}
        Me.NrPr = New TextBox() With {.Name = "NrPr", .Location = New Point(470, 128), .Size = New Size(150, 24)}
        Me.Label16 = New Label() With {.Name = "Label16", .Location = New Point(316, 128), .Size = New Size(150, 24)}
        Me.Frame1 = New GroupBox() With {.Name = "Frame1", .Location = New Point(8, 346), .Size = New Size(984, 40)}
        Me.ImpIrpef = New TextBox() With {.Name = "ImpIrpef", .Location = New Point(778, 188), .Size = New Size(150, 24)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(162, 38), .Size = New Size(150, 24)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(162, 248), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(624, 68), .Size = New Size(150, 24)}
        Me.Eurodepositi = New TextBox() With {.Name = "Eurodepositi", .Location = New Point(162, 218), .Size = New Size(150, 24)}
        Me.NumeroFattura = New TextBox() With {.Name = "NumeroFattura", .Location = New Point(162, 98), .Size = New Size(150, 24)}
        Me.Emolumentolordo = New TextBox() With {.Name = "Emolumentolordo", .Location = New Point(470, 158), .Size = New Size(150, 24)}
        Me.Label25 = New Label() With {.Name = "Label25", .Location = New Point(624, 248), .Size = New Size(150, 24)}
        Me.Label24 = New Label() With {.Name = "Label24", .Location = New Point(316, 248), .Size = New Size(150, 24)}
        Me.Label26 = New Label() With {.Name = "Label26", .Location = New Point(932, 248), .Size = New Size(150, 24)}
        Me.Label31 = New Label() With {.Name = "Label31", .Location = New Point(8, 218), .Size = New Size(150, 24)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(316, 188), .Size = New Size(150, 24)}
        Me.Label10 = New Label() With {.Name = "Label10", .Location = New Point(316, 158), .Size = New Size(150, 24)}
        Me.Label12 = New Label() With {.Name = "Label12", .Location = New Point(8, 128), .Size = New Size(150, 24)}
        Me.Label13 = New Label() With {.Name = "Label13", .Location = New Point(624, 98), .Size = New Size(150, 24)}
        Me.Label44 = New Label() With {.Name = "Label44", .Location = New Point(624, 188), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(8, 158), .Size = New Size(150, 24)}
        Me.Label40 = New Label() With {.Name = "Label40", .Location = New Point(8, 188), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(8, 38), .Size = New Size(150, 24)}
        Me.Label7 = New Label() With {.Name = "Label7", .Location = New Point(8, 248), .Size = New Size(150, 24)}
        Me.Label38 = New Label() With {.Name = "Label38", .Location = New Point(8, 68), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(316, 68), .Size = New Size(150, 24)}
        Me.Label37 = New Label() With {.Name = "Label37", .Location = New Point(624, 38), .Size = New Size(150, 24)}
        Me.Label36 = New Label() With {.Name = "Label36", .Location = New Point(8, 8), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(316, 38), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(624, 158), .Size = New Size(150, 24)}
        Me.Label8 = New Label() With {.Name = "Label8", .Location = New Point(8, 98), .Size = New Size(150, 24)}
        Me.Label15 = New Label() With {.Name = "Label15", .Location = New Point(316, 218), .Size = New Size(150, 24)}
        Me.Label11 = New Label() With {.Name = "Label11", .Location = New Point(316, 98), .Size = New Size(150, 24)}
        Me.NettoInPercipienti = New TextBox() With {.Name = "NettoInPercipienti", .Location = New Point(778, 218), .Size = New Size(150, 24)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(8, 310), .Size = New Size(120, 28), .Text = "Registra"}
        Me.NumeroTransazione = New TextBox() With {.Name = "NumeroTransazione", .Location = New Point(778, 128), .Size = New Size(150, 24)}
        Me.Label28 = New Label() With {.Name = "Label28", .Location = New Point(624, 218), .Size = New Size(150, 24)}
        Me.Label35 = New Label() With {.Name = "Label35", .Location = New Point(624, 128), .Size = New Size(150, 24)}
        Me.Frame3 = New GroupBox() With {.Name = "Frame3", .Location = New Point(8, 394), .Size = New Size(984, 40)}
        Me.Combo1 = New ComboBox() With {.Name = "Combo1", .Location = New Point(778, 158), .Size = New Size(150, 24)}
        Me.DataReport = New TextBox() With {.Name = "DataReport", .Location = New Point(778, 38), .Size = New Size(150, 24)}
        Me.Command7 = New Button() With {.Name = "Command7", .Location = New Point(256, 310), .Size = New Size(120, 28), .Text = "Chiudi"}
        Me.Option12 = New RadioButton() With {.Name = "Option12", .Location = New Point(470, 248), .Size = New Size(150, 24)}
        Me.Option11 = New RadioButton() With {.Name = "Option11", .Location = New Point(1086, 248), .Size = New Size(150, 24)}
        Me.Option10 = New RadioButton() With {.Name = "Option10", .Location = New Point(778, 248), .Size = New Size(150, 24)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(1240, 248), .Size = New Size(150, 24)}
        Me.AliquotaIrpef = New TextBox() With {.Name = "AliquotaIrpef", .Location = New Point(470, 188), .Size = New Size(150, 24)}
        Me.Ref_Nr = New TextBox() With {.Name = "Ref_Nr", .Location = New Point(778, 98), .Size = New Size(150, 24)}
        Me.TotaleImponibile = New TextBox() With {.Name = "TotaleImponibile", .Location = New Point(470, 218), .Size = New Size(150, 24)}
        Me.Command3 = New Button() With {.Name = "Command3", .Location = New Point(132, 310), .Size = New Size(120, 28), .Text = "Elimina riga"}
        Me.ClientSize = New Size(1000, 854)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.DataPercipienti)
        Me.Controls.Add(Me.DataFattura)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.DcRitenuta)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.NrPr)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.ImpIrpef)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Eurodepositi)
        Me.Controls.Add(Me.NumeroFattura)
        Me.Controls.Add(Me.Emolumentolordo)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label44)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.NettoInPercipienti)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.NumeroTransazione)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.DataReport)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.AliquotaIrpef)
        Me.Controls.Add(Me.Ref_Nr)
        Me.Controls.Add(Me.TotaleImponibile)
        Me.Controls.Add(Me.Command3)
        Me.Name = "PercipientiCorrezione_14"
        Me.Text = "Perceivers"
    End Sub
End Class
