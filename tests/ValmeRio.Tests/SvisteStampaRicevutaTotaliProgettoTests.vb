Imports Xunit

''' <summary>
''' Slips in the project totals of StampaRicevuta: the month's spending of an account
''' paid from the counterpart income (StampaRicevuta.20) and a month's contributions, which leave
''' out the year-end closing entries (StampaRicevuta.9).
''' </summary>
Public Class SvisteStampaRicevutaTotaliProgettoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
    End Sub

    ''' <summary>One line of a transaction: account, project, date, euro in (Dare) and out (Avere).</summary>
    Private Sub Riga(n As Integer, conto As Integer, data As Date, dare As Decimal, avere As Decimal)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto) values (@p0, 1, @p1, @p1, @p2, 10000001, 10000001, 1, 1, 1001, @p3, @p4, @p3, @p4, @p3, @p4)", n, data, conto, dare, avere)
    End Sub

    ''' <summary>Spending of 100 on account 600 in March 2024, paid from the counterpart income
    ''' account 610: the month's spending for the counterpart resource (2) is 100 (the test of the
    ''' counterpart line read the spending line's own account, so it never matched: 0).</summary>
    <Fact>
    Public Sub LaSpesaPagataDallaControparteSiConta()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (600, @p0, 'B.1.1', 'B.1.1', 10000001, 52, 'B.1', 4, 1)", "Pozzi")
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 17")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (17, 610, @p0)", "Proventi controparte")
        Riga(6201, 600, New Date(2024, 3, 10), 100, 0)
        Riga(6201, 610, New Date(2024, 3, 10), 0, 100)
        Assert.Equal(100.0, CDbl(Azienda.Chiama("StampaRicevuta", "F_SpesoMensileValorizzatoValuta", 600.0, New Date(2024, 3, 1), False, False, 1001.0, 0.0, 2.0)))
    End Sub

    ''' <summary>A contribution of 300 on the valued own-income account 630 in May 2024, and the
    ''' year-end balance-sheet closing of 50 against account 640: May's contributions are 300 (the
    ''' closing account was never left out, so 350).</summary>
    <Fact>
    Public Sub IContributiDelMeseLascianoFuoriLaChiusuraPatrimoniale()
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 15")
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtili where id = 5")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (15, 630, @p0)", "Proventi valorizzati")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (5, 640, @p0)", "Chiusura patrimoniale")
        Riga(6202, 630, New Date(2024, 5, 10), 0, 300)
        Riga(6202, 100, New Date(2024, 5, 10), 300, 0)
        Riga(6203, 630, New Date(2024, 5, 31), 0, 50)
        Riga(6203, 640, New Date(2024, 5, 31), 50, 0)
        Assert.Equal(300.0, CDbl(Azienda.Chiama("StampaRicevuta", "F_ApportiMese", 10000001.0, 1.0, 1001.0, 5, 2024)))
    End Sub
End Class
