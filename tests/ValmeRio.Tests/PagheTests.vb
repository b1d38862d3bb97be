' Drives the schedule, payment, asset, payroll and debit-note forms as a user would. Each test
' seeds rows with Azienda.Sql, opens a form, sets its controls and raises their events by hand
' (Enter as OnKeyPress with character 13, double-clicks on a grid's current cell). It then checks
' both what the form shows and what reached the database. Clic returns the messages raised during
' the click, so refusals are asserted by finding the translated text from ModuleTraduzioni in that
' list. Permission flags in AbilitazioneUtente are switched within a test and set back, and Si
' answers Yes to a delete's confirmation box.
Imports System.Windows.Forms
Imports Xunit

' Payroll, payments, schedules and assets: the forms of the "paghe" area, opened the program's way.
Public Class PagheTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub ScadenziarioApreLaRegistrazioneDeiPagamenti()
        Dim menu = Apri("Avvio_Scadenziario")
        Clic(menu, "Command10")
        Assert.True(Azienda.Visibile("ScadenziariRegistrazionePagamenti"))
        ' The menu hides itself once the registration form is shown, rather than staying open
        ' behind it.
        Assert.False(menu.Visible)
    End Sub

    <Fact>
    Public Sub EmissionePagamentiSoloConIlPermesso()
        Dim menu = Apri("Avvio_Scadenziario")
        ' The flag is cleared only after the menu is open, so the refusal must come from the click
        ' itself.
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = False
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato")), Clic(menu, "Command4"))
        Assert.False(Azienda.Visibile("PagamentiEmissione"))
        ' Set back to True so the second click opens the form and later code doesn't inherit the
        ' refusal.
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = True
        Clic(menu, "Command4")
        Assert.True(Azienda.Visibile("PagamentiEmissione"))
    End Sub

    ''' <summary>A batch picked in PagamentiDistintaModifica (Scadenziario Command14, double-click,
    ''' Command2) opens PagamentiEmissione2; the CBI code typed in its box (Enter) is kept in the
    ''' company's data.</summary>
    <Fact>
    Public Sub DistintaMemorizzaIlCodiceCbi()
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = True
        ' A datiazienda row must exist for the CBI code to be stored in; the check below reads its
        ' first row.
        Azienda.Sql(Ditta.Db, "insert into datiazienda (Nome) values (@p0)", "Ditta Prova")
        ' Batch 7, with Pagato and Presentata at 0, is the row the modify form's grid is expected
        ' to offer first.
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IDBanca, IdValuta, ImportoPagamento, Pagato, Presentata) values (7, 100, 1001, 50, 0, 0)")
        Clic(Apri("Avvio_Scadenziario"), "Command14")
        Dim d = Azienda.Maschera("PagamentiDistintaModifica")
        Dim g = CType(Controllo(d, "DataGrid1"), DataGridView)
        ' The double-click acts on the current cell, so it is placed on the batch number first, as
        ' a user's click would.
        g.CurrentCell = g.Rows(0).Cells("NumeroDistinta")
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Clic(d, "Command2")
        Dim cbi = CType(Controllo(Azienda.Maschera("PagamentiEmissione2"), "C_CBI"), TextBox)
        cbi.Text = "CBI0002"
        ' Enter in the CBI box; an empty list of messages means the code was kept without any
        ' warning.
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(cbi, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
        Assert.Equal("CBI0002", CStr(Azienda.Sql(Ditta.Db, "select IdentificativoCBI from datiazienda").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub CespiteDataTransazioneDopoLaChiusura()
        Dim f = Apri("CespitiInserimento")
        Dim data = CType(Controllo(f, "DataTransazione"), TextBox)
        ' The date is typed without separators; Enter turns 15032024 into 15/03/2024.
        data.Text = "15032024"
        Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("15/03/2024", data.Text)
        ' A date in 2023, before the closing, is not formatted but emptied.
        data.Text = "15032023"
        Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("", data.Text)
    End Sub

    <Fact>
    Public Sub BustaLocaleCorrezioneDataSenzaDipendente()
        ' Payslip 1 is chosen but no employee is seeded for it, so the form has no one to correct.
        Azienda.Campo("VariabiliComuni", "Id_Busta") = 1
        Dim f = Apri("GestioneBustePagaLocoCorrezione_14")
        Dim data = CType(Controllo(f, "databusta"), TextBox)
        data.Text = "15032024"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonCompleto")), messaggi)
        Assert.True(f.Visible)
        ' Besides the S_NonCompleto message, the form stays open and the typed text is left
        ' unformatted.
        Assert.Equal("15032024", data.Text)
    End Sub

    <Fact>
    Public Sub PartitarioMostraIMovimentiDopoLaChiusura()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (41, @p0, @p1, 2)", "Ferramenta Bianchi", "F41")
        ' Two invoices of the same supplier: 9001 of 2023 for 300 and 9002 of 2024 for 120.
        For Each riga In {New Object() {9001, New Date(2023, 6, 1), 300}, New Object() {9002, New Date(2024, 2, 1), 120}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, IDContatto, IdConto, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, idprogettorendiconto, IdValuta, IdSede, idsedecompetenza, Description) values (@p0, @p1, 41, 100, @p2, 0, @p2, 0, 10000001, 1001, 1, 1, @p3)", riga(0), riga(1), riga(2), "Fattura")
        Next
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 41
        Dim f = Apri("Partitario")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Assert.Equal("Ferramenta Bianchi", Controllo(f, "Nomesocieta").Text)
        ' By default only the movement after the closing, 9002, is listed.
        Assert.Equal({9002}, griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells("NumeroTransazione").Value)))
        ' Check3 widens the list to earlier movements, so 9001 joins it.
        CType(Controllo(f, "Check3"), CheckBox).Checked = True
        Assert.Equal({9001, 9002}, griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells("NumeroTransazione").Value)))
        ' The second row's balance is cumulative: 300 from 9001 plus 120 from 9002 gives 420.
        Assert.Equal(420D, CDec(griglia.Rows(1).Cells("Saldo").Value))
    End Sub

    <Fact>
    Public Sub RegistrazionePagamentiRifiutaUnaDataChiusa()
        Dim f = Apri("ScadenziariRegistrazionePagamenti")
        Controllo(f, "Iddata").Text = "15/03/2023"
        Controllo(f, "Data_report").Text = "15/03/2023"
        ' The count is taken before saving so the check below shows that the refused date wrote no
        ' rows.
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), Clic(f, "Command1"))
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub NotaDiDebitoCercataEApertaPerLaCorrezione()
        ' Notes 71 and 72 are registered as transactions 501 and 502; only 502 gets a movement
        ' below.
        For Each nota In {New Object() {71, 501}, New Object() {72, 502}}
            Azienda.Sql(Ditta.Db, "insert into NoteDiDebito (IDNota, IDConto, DataNotaDebito, IdNumeroTransazioneRegistrato, IdSedeRegistrato) values (@p0, 100, @p1, @p2, 1)", nota(0), New Date(2024, 4, 1), nota(1))
        Next
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, DataReport, IdConto, EuroDepositi, EuroPrelievi, idprogettorendiconto, IdValuta, IdSede) values (502, @p0, @p0, 100, 50, 0, 10000001, 1001, 1)", New Date(2024, 4, 1))
        Clic(Apri("Avvio_NoteDebito"), "Command4")
        Dim f = Azienda.Maschera("NoteDiDebitoModifica")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Controllo(f, "Numero_Ricerca").Text = "72"
        ' Searching by number 72 with Enter narrows the grid to that one note.
        Azienda.Evento(Controllo(f, "Numero_Ricerca"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal({72}, griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells("IDNota").Value)))
        griglia.CurrentCell = griglia.Rows(0).Cells(0)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnDoubleClick", EventArgs.Empty))
        ' The double-click loads the note's registered transaction, 502, into Nrmov.
        Assert.Equal("502", Controllo(f, "Nrmov").Text)
        Clic(f, "Command2")
        Assert.True(Azienda.Visibile("NoteDebitoProgettoCorreggi"))
    End Sub

    <Fact>
    Public Sub CespiteRegistratoSenzaMovimento()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Kenya")
        ' The insert lets the database assign the country's id, so it is read back as the largest
        ' one.
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        ' Account 401 belongs to project 10000002 and 402 to 10000001; both report codes are
        ' "B.02." followed by the id.
        For Each conto In {New Object() {401, "Attrezzature", 10000002}, New Object() {402, "Recupero cespiti", 10000001}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 4, 1)", conto(0), conto(1), "B.02." & CStr(conto(0)), conto(2))
        Next
        ' Row 20 points to account 402, which the saved asset is expected to carry as its IDFondo.
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (20, 402, @p0)", "Recupero")
        Dim f = Apri("CespitiInserimento")
        For Each campo In {New String() {"Descrizione", "Generatore"}, New String() {"Titolo", "GEN1"}, New String() {"Marca", "Honda"}, New String() {"Prezzo", "1500"}, New String() {"Quantita", "2"}, New String() {"QuotaAmm", "20"}}
            Controllo(f, campo(0)).Text = campo(1)
        Next
        Scegli(f, "DCStato", stato)
        Scegli(f, "DcProgettoL", 10000002)
        ' Entering the account box is raised as the user's focus would raise it, before the
        ' account is chosen.
        Azienda.Evento(Controllo(f, "DCBItem"), "OnEnter", EventArgs.Empty)
        Scegli(f, "DCBItem", 401)
        Clic(f, "Command2")
        Dim t = Azienda.Sql(Ditta.Db, "select IdProgetto, IDConto, IDFondo, Importo, NumeroTransazione from cespiti where Descrizione = @p0", "Generatore")
        ' Expected: project 10000002, account 401, fund 402, amount 3000 = price 1500 × quantity
        ' 2, and transaction -1 as no movement is booked.
        Assert.Equal("10000002 401 402 3000 -1", String.Join(" ", CType(Assert.Single(t.Rows), DataRow).ItemArray.Select(Function(v) CDec(v).ToString("0"))))
    End Sub

    <Fact>
    Public Sub PersonaleRegistraECancellaUnContratto()
        ' An open contact (Chiuso 0) with an empty Badge; the combo below picks it by id 40.
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica, Chiuso) values (40, @p0, '', 4, 0)", "Mario Rossi")
        Azienda.Sql(Ditta.Db, "insert into funzione (DescrizioneFunzione) values (@p0)", "Autista")
        Azienda.Sql(Ditta.Db, "insert into tipocontributo (IdTipoContributo, TipoContributo) values (1, @p0)", "Locale")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdMastro, IDTipoConto) values (400, @p0, 'B.01.1', 'B.01.1', 10000002, 4, 1)", "Personale locale")
        Dim f = Apri("Personale")
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSede", 2)
        Scegli(f, "DataCombo3", 40)
        ' The function's id is assigned by the database, so the largest one is the row just
        ' inserted.
        Scegli(f, "DataCombo1", CInt(Azienda.Sql(Ditta.Db, "select max(IdFunzione) from funzione").Rows(0)(0)))
        Scegli(f, "DataCombo2", 1)
        Scegli(f, "DCBItem", 400)
        Scegli(f, "DCValute", 1002)
        ' Each date is confirmed with Enter, after which the form fills Anno, here 2024.
        For Each d In {New String() {"DataStart", "01012024"}, New String() {"DataFine", "31122024"}}
            Controllo(f, d(0)).Text = d(1)
            Azienda.Evento(Controllo(f, d(0)), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Next
        Assert.Equal("2024", Controllo(f, "Anno").Text)
        Controllo(f, "salario").Text = "100"
        Controllo(f, "Mese0").Text = "100"
        Clic(f, "Command2")
        Dim t = Azienda.Sql(Ditta.Db, "select idcontatto, idprogetto, idconto, anno, importo from personale")
        Assert.Equal("40 10000002 400 2024 100", String.Join(" ", t.Rows(0).ItemArray.Select(Function(v) CDec(v).ToString("0"))))
        ' After saving, the form clears the person's box for a new contract.
        Assert.Equal("", Controllo(f, "DataCombo3").Text)
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        ' The first visible cell is taken because a DataGridView throws when CurrentCell is set to
        ' a hidden one.
        griglia.CurrentCell = griglia.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        ' The double-click loads the saved contract back, so the person's name reappears.
        Azienda.Evento(griglia, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("Mario Rossi", Controllo(f, "DataCombo3").Text)
        Azienda.Campo("AbilitazioneUtente", "AB_Cancella") = False
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato")), Clic(f, "Command3"))
        Azienda.Campo("AbilitazioneUtente", "AB_Cancella") = True
        ' With the permission back, the delete asks for confirmation and Si answers it Yes; then
        ' the table is empty.
        Si(Sub() CType(Controllo(f, "Command3"), Button).PerformClick())
        Assert.Empty(Azienda.Sql(Ditta.Db, "select * from personale").Rows)
    End Sub

    ''' <summary>
    ''' Runs an action that shows a confirmation box and answers Yes to it. A Windows Forms timer
    ''' ticks only through the message loop, which the modal box keeps running. Every 200 ms the
    ''' handler closes each open MessageBoxForm with Yes. The copy to a list is needed because
    ''' closing a form changes OpenForms while it is being enumerated. The timer is disposed in
    ''' Finally so it can't answer boxes after the action, even when the action throws.
    ''' </summary>
    Private Shared Sub Si(lavoro As Action)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then m.DialogResult = DialogResult.Yes : m.Close()
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
        Finally
            t.Dispose()
        End Try
    End Sub
End Class
