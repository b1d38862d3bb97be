Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the schedules of the customers' credits and the suppliers' debts
''' (CalcolaScadenze), rebuilt for one contact as the schedule screens rebuild them, and in the
''' screen that allocates a supplier's payment to its instalments
''' (FrmFornitoriDebitiScadenzeInserimento).
''' </summary>
Public Class SvisteCalcolaScadenzeCreditiDebitiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A contact of the ledger mastro (3 customers, 2 suppliers), in the schedules' view
    ''' CercaStatoBadge, with terms of three instalments at 30, 60 and 90 days, and one posting of
    ''' 10/03/2024 in KES at rate 2 for each euro amount (a deposit for a customer, a withdrawal for
    ''' a supplier).</summary>
    Private Sub Contatto(id As Integer, mastro As Integer, ParamArray importi() As Decimal)
        Dim db = Ditta.Db
        Azienda.Sql(db, "update elencosedi set IdStato = 1 where IdSede = 1")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, IdMastro, IdProgetto) values (@p0, @p1, @p2, 10000001)", id, "Conto " & id, mastro)
        Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) values (@p0, @p1, @p0)", id, "Tipo " & id)
        Azienda.Sql(db, "insert into CondizioniPagamento (Descrizione, NRrate, Scadenza1, Scadenza2, Scadenza3, IdTipoRimessa) values (@p0, '3', 30, 60, 90, 1)", "Tre rate " & id)
        Dim termini = Azienda.Sql(db, "select IDPagamento from CondizioniPagamento where Descrizione = @p0", "Tre rate " & id).Rows(0)(0)
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica, idpagamento) values (@p0, @p1, @p2, @p0, @p3)", id, "Contatto " & id, "XX01" & id.ToString("00000"), termini)
        For n = 0 To importi.Length - 1
            Dim dare = If(mastro = 3, importi(n), 0D), avere = If(mastro = 3, 0D, importi(n))
            Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IDContatto, IdProgetto, idprogettorendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, idPagamento, Description) values (@p0, 1, @p1, @p1, @p2, @p2, 10000001, 10000001, 1002, @p3 * 2, @p4 * 2, @p3, @p4, @p5, @p6)", id * 10 + n, New Date(2024, 3, 10), id, dare, avere, termini, "Fattura " & n)
        Next
    End Sub

    ''' <summary>The instalments of a contact's schedule table, by debt and number, as
    ''' "amount/paid" or with the currency and rate "amount/paid/currency/rate".</summary>
    Private Function Rate(tabella As String, id As Integer, valuta As Boolean) As String
        Dim t = Azienda.Sql(Ditta.Db, "select ImportoPagamento, ImportoPagato, IdValuta, TassoC from " & tabella & " where IdFornitore = @p0 order by IdDebito, RataNr", id)
        Dim n = Function(v As Object) If(IsDBNull(v), "-", CDec(v).ToString("0.##", Globalization.CultureInfo.InvariantCulture))
        Return String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) n(r(0)) & "/" & n(r(1)) & If(valuta, "/" & n(r(2)) & "/" & n(r(3)), "")))
    End Function

    ''' <summary>Two credits of 300 and 100 on three-instalment terms: each is split into three open
    ''' thirds (the instalments had the full amount, the last a negative one, all already collected,
    ''' and only the first credit was split).</summary>
    <Fact>
    Public Sub OgniCreditoSiDivideInTreRateDaIncassare()
        Contatto(7001, 3, 300D, 100D)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CalcolaScadenze", "CaricaCreditiScad", 7001.0))
        Assert.Equal("100/0 100/0 100/0 33.33/0 33.33/0 33.34/0", Rate("ClientiIncassi", 7001, False))
    End Sub

    ''' <summary>Two debts of 300 and 100 in KES on three-instalment terms: each is split into three
    ''' open thirds that keep the debt's currency and rate (the added instalments took the amount as
    ''' currency and rate, all were already paid, and only the first debt was split).</summary>
    <Fact>
    Public Sub OgniDebitoSiDivideInTreRateDaPagareNellaSuaValuta()
        Contatto(7002, 2, 300D, 100D)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CalcolaScadenze", "CaricaDebitiScad", 7002.0))
        Assert.Equal("100/0/1002/2 100/0/1002/2 100/0/1002/2 33.33/0/1002/2 33.33/0/1002/2 33.34/0/1002/2", Rate("FornitoriPagamenti", 7002, True))
    End Sub

    ''' <summary>The monthly schedule (Calcola_scadenze_mese, as Avvio_Scadenziario's Command44 runs
    ''' it) of an empty listed table and then the customers' instalments: the open 250 due in May 2024
    ''' is in its month (the empty table's recordset stayed open, so no later table was read).</summary>
    <Fact>
    Public Sub UnaTabellaVuotaNonFaPerdereLeScadenzeDelleAltre()
        Dim db = Ditta.Db
        For Each tabella In {"ElencoFilesScadenze", "contatorePd", "DatiGenerali", "AltriPagamenti", "ClientiIncassi"}
            Azienda.Sql(db, "delete from " & tabella)
        Next
        Azienda.Sql(db, "insert into contatorePd (Id, IdDate) values (1, @p0)", New Date(2024, 1, 1))
        Azienda.Sql(db, "insert into DatiGenerali (ID, DataCons) values (1, @p0)", New Date(2024, 1, 1))
        Azienda.Sql(db, "insert into ElencoFilesScadenze (IdTabella, Descrizione, Fatto) values (1, @p0, 0)", "AltriPagamenti")
        Azienda.Sql(db, "insert into ElencoFilesScadenze (IdTabella, Descrizione, Fatto) values (2, @p0, 0)", "ClientiIncassi")
        Azienda.Sql(db, "insert into ClientiIncassi (IdFornitore, RataNr, DataPagamento, ImportoPagamento, ImportoPagato) values (7003, 1, @p0, 300, 50)", New Date(2024, 5, 10))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CalcolaScadenziario", "Calcola_scadenze_mese"))
        Dim t = Azienda.Sql(db, "select Mese, Anno, ClientiIncassi from ScadenzeMensili")
        Assert.Equal({"5/2024:250"}, t.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "/" & r(1) & ":" & CDec(r(2)).ToString("0.##", Globalization.CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>A debt of 10/03/2024 recomputed (RiCalcola_scadenza) on 30-day terms without a
    ''' due-day rule, right after a due date on 30-day terms due on the 20th: the debt is due
    ''' 10/04/2024 (the 20th of the earlier terms was kept, giving 20/04/2024).</summary>
    <Fact>
    Public Sub SenzaDecorrenzaLaScadenzaNonPrendeIlGiornoDiPrima()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into CondizioniPagamentoDecorrenza (Descrizione, GiornoScadenza, GiornoScadenza1, GiornoScadenza2, GiornoScadenza3, mese1, mese2, mese3) values (@p0, 20, 0, 0, 0, 0, 0, 0)", "Il 20")
        Azienda.Sql(db, "insert into CondizioniPagamento (Descrizione, NRrate, IDDecorrenza, Scadenza1) values (@p0, '1', (select max(IDDecorrenza) from CondizioniPagamentoDecorrenza), 30)", "30 gg il 20")
        Azienda.Sql(db, "insert into CondizioniPagamento (Descrizione, NRrate, Scadenza1) values (@p0, '1', 30)", "30 gg")
        Dim termini = Function(d As String) Azienda.Sql(db, "select IDPagamento from CondizioniPagamento where Descrizione = @p0", d).Rows(0)(0)
        Azienda.Campo("CalcolaScadenze", "NomeTabellaPagamento") = "fornitoriPagamenti"
        Azienda.Chiama("CalcolaScadenze", "CalcolaData_scadenza", New Date(2024, 3, 10), termini("30 gg il 20"), 1)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CalcolaScadenze", "RiCalcola_scadenza", 7004, 100, 7004, New Date(2024, 3, 10), termini("30 gg")))
        Assert.Equal(New Date(2024, 4, 10), CDate(Azienda.Sql(db, "select DataPagamento from FornitoriPagamenti where IdDebito = 7004").Rows(0)(0)))
    End Sub

    ''' <summary>A payment of 500 of which 300 is already allocated to a supplier's instalment of
    ''' 300, shown again in the allocation screen and that instalment picked, with no new amount
    ''' yet: the instalment keeps its 300 paid, while the screen counts it as open, 500 left
    ''' (picking it zeroed it in the table at once, lost if the user moved on).</summary>
    <Fact>
    Public Sub MostrareUnaRataGiaPagataNonNeAzzeraIlPagato()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (7005, @p0, 1)", "Fornitore 7005")
        Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IDContatto, IdProgetto, idprogettorendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description) values (7005, 1, @p0, @p0, 100, 7005, 10000001, 10000001, 1001, 0, 500, 0, 500, @p1)", New Date(2024, 3, 10), "Pagamento 7005")
        Dim transazione = Azienda.Sql(db, "select IDTransazione from partitadoppia where NumeroTransazione = 7005").Rows(0)(0)
        Azienda.Sql(db, "insert into FornitoriDebiti (IDFornitore, Descrizione, ImportoDebito) values (7005, @p0, 300)", "Fattura 7005")
        Azienda.Sql(db, "insert into FornitoriPagamenti (IdDebito, IdFornitore, idTransazione, NRrate, RataNr, IdData, DataPagamento, ImportoPagamento, ImportoPagato) values ((select max(IdDebito) from FornitoriDebiti), 7005, @p0, 1, 1, @p1, @p1, 300, 300)", transazione, New Date(2024, 3, 1))
        Dim movimento = Azienda.Campo("ModuliUniversali", "rrcd8")
        If CInt(CallByName(movimento, "State", CallType.Get)) <> 0 Then CallByName(movimento, "Close", CallType.Method)
        CallByName(movimento, "Open", CallType.Method, "select P.*, C.NomeSocietà from partitadoppia P inner join contatti C on C.IdContatto = P.IDContatto where P.NumeroTransazione = 7005", Azienda.Campo("ModuliUniversali", "cn"), 1, 2)
        Dim f = Apri("FrmFornitoriDebitiScadenzeInserimento")
        Dim griglia = CType(Controllo(f, "DataGrid2"), DataGridView)
        griglia.CurrentCell = griglia.Rows(0).Cells(5)
        Azienda.Evento(griglia, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("500,00", Controllo(f, "ResiduoPagato").Text)
        Assert.Equal(300D, CDec(Azienda.Sql(db, "select ImportoPagato from FornitoriPagamenti where IdFornitore = 7005").Rows(0)(0)))
    End Sub
End Class
