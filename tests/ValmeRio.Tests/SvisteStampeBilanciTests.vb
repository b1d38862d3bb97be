Imports Xunit

''' <summary>
''' Slips in the balance and project-analysis builders of StampeBilanci1_14.
''' </summary>
Public Class SvisteStampeBilanciTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The project analysis in euro (Avvia_Bilanci) takes the project's currency share,
    ''' 25, into PQuotaVal (the UPDATE was built and then overwritten, never run).</summary>
    <Fact>
    Public Sub LaQuotaValutaDelProgettoEntraNellAnalisi()
        Azienda.Sql(Ditta.Db, "update progetti set QuotaVal = 25 where id = 10000002")
        Azienda.ModaliChiuse(
            Sub()
                Azienda.Chiama("StampeBilanci1_14", "CreaTabelleAnalisiProgettiEuro", 0)
                Azienda.Sql(Ditta.Db, "insert into AnalisiProgettiEuro (IdProgetto) values (10000002)")
                Azienda.Chiama("StampeBilanci1_14", "AggiornaTabelleAnalisiProgettiEuro", 0)
            End Sub)
        Assert.Equal(25D, CDec(Azienda.Sql(Ditta.Db, "select PQuotaVal from AnalisiProgettiEuro where IdProgetto = 10000002").Rows(0)(0)))
    End Sub

    ''' <summary>The covers' print with neither a posting number nor a date range (StampaCovers with
    ''' no row chosen) builds StampaRegistrazione over all postings: the deposit of 40 is in it
    ''' (the WHERE began with AND and the view was not created).</summary>
    <Fact>
    Public Sub LaStampaSenzaNumeroNeDateHaLaSuaVista()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (96201, 'Conto 96201', 'B.96201', 'B.96201', 10000001, 31, 'B.96201', 2, 1)")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (96201, 1, '20240305', '20240305', 96201, 31, 10000002, 10000002, 1001, 40, 0, 40, 0)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("StampeBilanci1_14", "CreaStampaSerieRegistrazionePdDataTransazione", 0.0, 0.0, False, 0.0, 0.0, 0.0, "", ""))
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from StampaRegistrazione where NumeroTransazione = 96201").Rows(0)(0)))
    End Sub

    ''' <summary>The yearly analysis of project charges (EstrazioniOneriProgettiDaAnno) called with no
    ''' year starts from this year: AnalisiAnni holds the branch project's 30 of January, with no
    ''' message (year 0 made some 24,000 month columns, so the CREATE failed and each month's
    ''' updates showed a message).</summary>
    <Fact>
    Public Sub LAnalisiSenzaAnnoParteDaQuestAnno()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (96202, 1, @p0, @p0, 110, 31, 10000002, 10000002, 1001, 30, 0, 30, 0)", New Date(Date.Today.Year, 1, 20))
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("StampeBilanci1_14", "EstrazioniOneriProgettiDaAnno", Type.Missing))
        Assert.Empty(messaggi)
        Assert.Equal(30D, CDec(Azienda.Sql(Ditta.Db, "select Speso1 from AnalisiAnni where IdProgetto = 10000002").Rows(0)(0)))
    End Sub

    ''' <summary>The same analysis for this year counts for the NGO project 10000001 only its cost
    ''' accounts (ledger 4): a cost of 50 paid from the bank in January gives 50 (the pass for the
    ''' NGO named project 100000001, which no project is, so the cost and the bank cancelled out
    ''' to 0).</summary>
    <Fact>
    Public Sub LAnalisiDellOngContaSoloICosti()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (96203, 'Conto 96203', 'B.96203', 'B.96203', 10000001, 52, 'B.96203', 4, 1)")
        For Each riga In {New Object() {96203, 50, 0}, New Object() {100, 0, 50}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (96203, 1, @p0, @p0, @p1, 31, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3)", New Date(Date.Today.Year, 1, 20), riga(0), riga(1), riga(2))
        Next
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("StampeBilanci1_14", "EstrazioniOneriProgettiDaAnno", Date.Today.Year))
        Assert.Empty(messaggi)
        Assert.Equal(50D, CDec(Azienda.Sql(Ditta.Db, "select Speso1 from AnalisiAnni where IdProgetto = 10000001").Rows(0)(0)))
    End Sub
End Class
