Imports Xunit

''' <summary>
''' Slips in the application of exchange rates (NuovaApplCambi), on the company of
''' Contabilita with KES to the euro in February and March 2024 (InforEuro) and to the dollar in
''' June 2024 (UN), and USD beside the currencies.
''' </summary>
Public Class SvisteApplicazioneCambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from valute where Id = 1004").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into valute (Id, Descrizione) values (1004, @p0)", "USD")
            Azienda.Sql(db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 120)", New Date(2024, 2, 1), New Date(2024, 2, 29))
            Azienda.Sql(db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 125)", New Date(2024, 3, 1), New Date(2024, 3, 31))
            Azienda.Sql(db, "insert into CambiUn (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 130)", New Date(2024, 6, 1), New Date(2024, 6, 30))
        End If
    End Sub

    ''' <summary>A KES deposit of the office and project given, dated (invoice too) on the day,
    ''' whose euro amount is still 5.</summary>
    Private Sub Movimento(numero As Integer, data As Date, sede As Integer, progetto As Integer, importo As Integer)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataFattura, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, IdSedeCompetenza, IdSedeAmm) values (@p0, @p2, @p1, @p1, 110, @p3, @p3, 1002, @p4, 0, 5, 0, @p2, @p2)", numero, data, sede, progetto, importo)
    End Sub

    ''' <summary>Runs a rate job on PartitaDoppia with entries priced at their transaction date and
    ''' no union of projects, then puts those globals back; returns the messages it showed.</summary>
    Private Shared Function Applica(lavoro As Action) As List(Of String)
        Dim globali = {New Object() {"VariabiliComuni", "DataFat", False}, New Object() {"VariabiliComuni", "DataRep", False},
                       New Object() {"VariabiliComuni", "NomeContabilità", "PartitaDoppia"}, New Object() {"FunzioniBudget", "S_Unione", False}}
        Dim vecchi = globali.Select(Function(g) Azienda.Campo(CStr(g(0)), CStr(g(1)))).ToList()
        For Each g In globali
            Azienda.Campo(CStr(g(0)), CStr(g(1))) = g(2)
        Next
        Try
            Return Azienda.ModaliChiuse(lavoro)
        Finally
            For i = 0 To globali.Length - 1
                Azienda.Campo(CStr(globali(i)(0)), CStr(globali(i)(1))) = vecchi(i)
            Next
        End Try
    End Function

    ''' <summary>InforEuro applied to Nairobi's office from 15 March with no end, as
    ''' CambiApplicaInforEuroSedi passes it, converts the KES entries from that day only: 20 March
    ''' at March's 125, not 5 March nor 10 February (the start given was replaced by the year's
    ''' start when the end was empty, and moved back to the 1st of its month for the entries
    ''' too).</summary>
    <Fact>
    Public Sub LInforEuroDellUfficioConverteDallInizioDato()
        Movimento(9601, New Date(2024, 2, 10), 2, 10000002, 1000)
        Movimento(9602, New Date(2024, 3, 5), 2, 10000002, 1000)
        Movimento(9603, New Date(2024, 3, 20), 2, 10000002, 1000)
        Applica(Sub() Azienda.Chiama("NuovaApplCambi", "Applica_NewTassiEuro", 0.0, 2.0, 1, "15/03/2024", "", False, False, False))
        Dim t = Azienda.Sql(Ditta.Db, "select EuroDepositi from partitadoppia where NumeroTransazione between 9601 and 9603 order by NumeroTransazione")
        Assert.Equal("5 5 8", String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0.##"))))
    End Sub

    ''' <summary>The local balance with the UN rates toward USD (Avvia_Bilanci's Option7, mode 5)
    ''' converts a KES entry of June: 1300 at 130 gives 10 (mode 5 made no rate row, so the entry
    ''' kept 1300 at rate 1).</summary>
    <Fact>
    Public Sub IlBilancioLocoConICambiOnuConverteInDollari()
        Movimento(9611, New Date(2024, 6, 12), 1, 10000001, 1300)
        Applica(Sub() Azienda.Chiama("NuovaApplCambi", "Applica_NewTassiBilLoco", 10000001.0, 0.0, 0.0, "01/06/2024", "30/06/2024", 5, "USD", 1004.0))
        Assert.Equal(10D, CDec(Azienda.Sql(Ditta.Db, "select DareBLoco from partitadoppia where NumeroTransazione = 9611").Rows(0)(0)))
    End Sub

    ''' <summary>InforEuro applied to the report of a project with no entries yet, after its
    ''' entries, as CambiReportApplica's Option1 does, shows no error (the empty Min and Max of the
    ''' entries' dates were put in dates, one error box each).</summary>
    <Fact>
    Public Sub IlReportDiUnProgettoSenzaMovimentiNonDaErrori()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart, IdDateProroga) values (10000003, @p0, 1, 0, 1001, @p1, @p2)", "Nuovo", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Applica(Sub() Azienda.Chiama("NuovaApplCambi", "Applica_NewTassiEuro", 10000003.0, 0.0, 1, "01/01/2024", "31/12/2024", False, False, False))
        Assert.Empty(Applica(Sub() Azienda.Chiama("NuovaApplCambi", "Applica_NewTassiReport", 10000003.0, "01/01/2024", "31/12/2024", 1, "Euro", 1001.0)))
    End Sub

    ''' <summary>Two rates of a project for the same month (its own rates, 100 and 125 for KES in
    ''' January 2024), as CambiApplicaEsercizioAperto loads them: one of them stays in the rate
    ''' table (the containment check counted each row itself, so both went and January had no
    ''' rate).</summary>
    <Fact>
    Public Sub DueCambiDelloStessoMeseNeLascianoUno()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdWhat, IdDateStart) values (92000001, @p0, 1, 0, 1001, 3, @p1)", "Doppio", New Date(2024, 1, 1))
        For Each tasso In {100, 125}
            Azienda.Sql(Ditta.Db, "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto) values (1002, @p0, @p1, @p2, 92000001)", New Date(2024, 1, 1), New Date(2024, 1, 31), tasso)
        Next
        Applica(Sub() Azienda.Chiama("NuovaApplCambi", "CaricaTassiEuroATutti", New Date(2024, 1, 1), New Date(2024, 12, 31), 0.0))
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select Tasso from CambiaDiretto" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " where IdProgetto = 92000001").Rows.Count)
    End Sub

    ''' <summary>Two fixed rates of a project reported in USD for the same month (KES at 100 and
    ''' 125 in January 2024), with a KES entry of that month: one of them stays in the report rate
    ''' table (both went, as in the euro rates).</summary>
    <Fact>
    Public Sub DueCambiFissiDelloStessoMeseNeLascianoUnoNelReport()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdWhat, IdDateStart) values (92000002, @p0, 1, 0, 1004, 7, @p1)", "Fissi", New Date(2024, 1, 1))
        For Each tasso In {100, 125}
            Azienda.Sql(Ditta.Db, "insert into CambiFissi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdValutaReport, Dividi) values (1002, @p0, @p1, @p2, 92000002, 1004, 1)", New Date(2024, 1, 1), New Date(2024, 1, 31), tasso)
        Next
        Movimento(9201, New Date(2024, 1, 15), 1, 92000002, 1000)
        Applica(Sub()
                    Azienda.Chiama("NuovaApplCambi", "CaricaTassiEuroATutti", New Date(2024, 1, 1), New Date(2024, 12, 31), 0.0)
                    Azienda.Chiama("NuovaApplCambi", "CaricaTassiReportATutti", "01/01/2024", "31/12/2024", 0.0)
                End Sub)
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select Tasso from CambiaDirettoReport" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " where IdProgetto = 92000002").Rows.Count)
    End Sub
End Class
