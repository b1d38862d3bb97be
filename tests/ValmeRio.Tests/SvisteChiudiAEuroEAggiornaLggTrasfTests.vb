Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the closings' postings (GestioneBilanci): the move of a currency balance
''' to euro (ChiudiAEuro) left the currency debit off the first transaction's source line, and the
''' transfer accounts' opening (Aggiorna_Lgg_Trasf) gave the second pair the first pair's currency
''' amount when the second account has none.
''' </summary>
Public Class SvisteChiudiAEuroEAggiornaLggTrasfTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A cash account holds 60000 shillings (500 euro) on the Nairobi project and 200
    ''' euro on the NGO: ChiusuraPatrimoniali's Command2 moves each balance to euro in two
    ''' transactions, each balanced in currency as in euro (the first one's source line had no
    ''' currency amount, while its transit line took the 60000).</summary>
    <Fact>
    Public Sub ChiudiAEuroBilanciaLaValutaDiOgniRegistrazione()
        ContiTransitori()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7810, @p0, 'C.IV.2.7810', 'C.IV.2.7810', 10000001, 31, 'C.IV.1', 3, 1)", "Cassa scellini")
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, @p3, 0, 10000001, @p4, @p5, @p5, @p6, @p7, @p8, @p9, @p10, @p7, @p8)"
        For Each saldo In {New Object() {781, 10000002, 2, 1002, 60000, 500}, New Object() {782, 10000001, 1, 1001, 200, 200}}
            Azienda.Sql(Ditta.Db, Riga, saldo(0), New Date(2024, 5, 10), 7810, 31, saldo(1), saldo(2), saldo(3), saldo(4), 0, saldo(5), 0)
            Azienda.Sql(Ditta.Db, Riga, saldo(0), New Date(2024, 5, 10), 250, 52, saldo(1), saldo(2), saldo(3), 0, saldo(4), 0, saldo(5))
        Next
        Clic(Apri("Avvio_contabilita"), "Button17")
        Dim f = Azienda.Maschera("ChiusuraPatrimoniali")
        Scegli(f, "DataCombo2", 7810)
        Controllo(f, "Descrizione").Text = "Chiusura 7810"
        Controllo(f, "DataReg").Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataReg"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Clic(f, "Command2")
        Dim t = Azienda.Sql(Ditta.Db, "select numerotransazione, sum(eurodepositi - europrelievi), sum(DValuta - AValuta) from partitadoppia where Description = @p0 group by numerotransazione", "Chiusura 7810")
        Assert.Equal(4, t.Rows.Count)
        Assert.All(t.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("0 0", CDec(r(1)).ToString("0") & " " & CDec(r(2)).ToString("0")))
    End Sub

    ''' <summary>The funds sent (210) hold 1000 euro and 150000 shillings, the transfers from the
    ''' field (230) 400 euro with no currency amount: Aggiorna_Lgg_Trasf's second pair, on 230 and
    ''' 210, carries no currency (it carried the first pair's 150000).</summary>
    <Fact>
    Public Sub IlSecondoGiroDeiTrasferimentiNonPrendeLaValutaDelPrimo()
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, 52, 0, 10000001, 10000001, 1, 1, @p3, @p4, 0, @p5, 0, @p6, @p7)"
        Azienda.Sql(Ditta.Db, Riga, 784, New Date(2024, 3, 1), 210, 1002, 150000, 1000, 150000, 0)
        Azienda.Sql(Ditta.Db, Riga, 785, New Date(2024, 3, 1), 230, 1001, 400, 400, DBNull.Value, DBNull.Value)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestioneBilanci", "Aggiorna_Lgg_Trasf", 10000001.0, New Date(2024, 12, 31), New Date(2024, 12, 31), "Apertura 78", 1.0))
        Dim t = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi - europrelievi, isnull(DValuta, 0) - isnull(AValuta, 0) from partitadoppia where Description = @p0 and numerotransazione = (select max(numerotransazione) from partitadoppia where Description = @p0) order by idconto", "Apertura 78")
        Assert.Equal("210:-400:0 230:400:0", String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0") & ":" & CDec(r(2)).ToString("0"))))
    End Sub

    ''' <summary>Project 10000002's funds sent (210) hold 1000 euro and 150000 shillings, its transfers
    ''' from the field (230) 400 euro with no currency amount: the loco pair of the project's closing
    ''' (AggiornaLgg_TrasfPr), on 230 and 210, carries no currency (it carried the first pair's
    ''' 150000).</summary>
    <Fact>
    Public Sub LaSerieLocoDelProgettoNonPrendeLaValutaDegliInvii()
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, 52, 0, 10000001, 10000002, 2, 2, @p3, @p4, 0, @p5, 0, @p6, @p7)"
        Azienda.Sql(Ditta.Db, Riga, 786, New Date(2024, 3, 1), 210, 1002, 150000, 1000, 150000, 0)
        Azienda.Sql(Ditta.Db, Riga, 787, New Date(2024, 3, 1), 230, 1001, 400, 400, DBNull.Value, DBNull.Value)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestioneBilanci", "AggiornaLgg_TrasfPr", 10000002.0, New Date(2024, 12, 31), New Date(2024, 12, 31), "Apertura 79", 0.0))
        Dim t = Azienda.Sql(Ditta.Db, "select count(*), sum(eurodepositi - europrelievi), sum(isnull(DValuta, 0) - isnull(AValuta, 0)) from partitadoppia where Description = @p0 and idconto = 230", "Apertura 79")
        Assert.Equal("1:400:0", String.Join(":", t.Rows(0).ItemArray.Select(Function(v) CDec(v).ToString("0"))))
    End Sub

    ''' <summary>The NGO's office 3 holds 500 euro and 50000 shillings on the transfers from the
    ''' field (230), office 4 400 euro with no currency amount on the funds sent (210): after office
    ''' 3's opening, office 4's first pair (Aggiorna_Lgg_Trasf), on 200 and 210, carries no currency
    ''' (it carried the 50000 of office 3's run).</summary>
    <Fact>
    Public Sub IlPrimoGiroDeiTrasferimentiNonPrendeLaValutaDellaSedePrima()
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, 52, 0, 10000001, 10000001, @p3, @p3, @p4, @p5, 0, @p6, 0, @p7, 0)"
        Azienda.Sql(Ditta.Db, Riga, 788, New Date(2024, 1, 10), 230, 3, 1002, 50000, 500, 50000)
        Azienda.Sql(Ditta.Db, Riga, 789, New Date(2024, 1, 10), 210, 4, 1001, 400, 400, DBNull.Value)
        For Each sede In {3.0, 4.0}
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestioneBilanci", "Aggiorna_Lgg_Trasf", 10000001.0, New Date(2024, 2, 1), New Date(2024, 2, 1), "Apertura 80", sede))
        Next
        Dim t = Azienda.Sql(Ditta.Db, "select count(*), sum(isnull(DValuta, 0) - isnull(AValuta, 0)) from partitadoppia where Description = @p0 and idconto = 200", "Apertura 80")
        Assert.Equal("1:0", String.Join(":", t.Rows(0).ItemArray.Select(Function(v) CDec(v).ToString("0"))))
    End Sub
End Class
