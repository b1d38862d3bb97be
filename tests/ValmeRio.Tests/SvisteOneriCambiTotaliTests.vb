Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in ValmeRio's forms: the local staff charges copied into the payslip
''' standards on closing LocalStaffBasicTable, the rate periods that closing InsValute makes, and
''' the totals frame of a posting's review (M_MovimentiMae).
''' </summary>
Public Class SvisteOneriCambiTotaliTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Local staff charges (LocalStaffBasicTable) closed twice, a new charge added in
    ''' between: each charge of the branch's state is copied once into BustePagaStd2024 (type 7),
    ''' and a charge of another state is not.</summary>
    <Fact>
    Public Sub IOneriDelloStatoDellaSedeVannoNelleBustePagaUnaVolta()
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = 5 where IdSede = 2")
        Azienda.Campo("VariabiliComuni", "F_sede") = 2.0
        Const Onere = "insert into BustePagaLocoLocalCharges (Descrizione, idConto, idSede, idStato) values (@p0, @p1, 0, @p2)"
        Azienda.Sql(Ditta.Db, Onere, "Cassa malattia", 200, 5)
        Azienda.Sql(Ditta.Db, Onere, "Fondo pensione", 210, 7)
        Azienda.ModaliChiuse(Sub() Apri("LocalStaffBasicTable").Close())
        Azienda.Sql(Ditta.Db, Onere, "Assicurazione", 220, 5)
        Azienda.ModaliChiuse(Sub() Apri("LocalStaffBasicTable").Close())
        Dim righe = Azienda.Sql(Ditta.Db, "select IdContoA, IdStato from BustePagaStd2024 where IdTipoAnagrafica = 7 order by IdContoA")
        Assert.Equal({"200.5", "220.5"}, righe.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "." & r(1)))
    End Sub

    ''' <summary>Currencies of a branch (InsValute) closed with a rate period that starts on the
    ''' project's start and ends before its report date: the period from the day after it up to the
    ''' report date is made, the existing one keeping its rate.</summary>
    <Fact>
    Public Sub IlPeriodoDopoUnCambioEsistenteArrivaAlReport()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart, IdDateProroga) values (10000003, @p0, 3, 0, 1001, @p1, @p2)", "Scuole", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into valuteLoco (Id, Descrizione, IdSede) values (1002, 'KES', 3)")
        Azienda.Sql(Ditta.Db, "insert into datereport (ID, IdData, KindOfReport, Periodo) values (10000003, @p0, 'report', 1)", New Date(2024, 6, 30))
        Azienda.Sql(Ditta.Db, "insert into cambi (IdValuta, Inizio, Fine, Tasso, TassoCalcolato, IdProgetto, IdSede) values (1002, @p0, @p1, 150, 0, 10000003, 3)", New Date(2024, 1, 1), New Date(2024, 3, 31))
        Azienda.Campo("VariabiliComuni", "Id_sede") = 3.0
        Azienda.ModaliChiuse(Sub() Apri("InsValute").Close())
        Dim periodi = Azienda.Sql(Ditta.Db, "select Inizio, Fine, Tasso from cambi where IdProgetto = 10000003 order by Inizio")
        Assert.Equal({"01/01/2024-31/03/2024 150", "01/04/2024-30/06/2024 1"}, periodi.Rows.Cast(Of DataRow).Select(Function(r) CDate(r(0)).ToString("dd/MM/yyyy") & "-" & CDate(r(1)).ToString("dd/MM/yyyy") & " " & CDbl(r(2))))
    End Sub

    ''' <summary>Review of a posting (M_MovimentiMae): the totals frame, with the balances and the
    ''' two save buttons, is on the form.</summary>
    <Fact>
    Public Sub LaRevisioneDiUnaRegistrazioneMostraTotaliEPulsanti()
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdValuta, idprogettorendiconto, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi) values (960, 1, @p0, @p0, @p1, 1001, 10000001, 1, @p2, @p3, @p2, @p3)"
        Azienda.Sql(Ditta.Db, Riga, New Date(2024, 4, 2), 100, 0, 80)
        Azienda.Sql(Ditta.Db, Riga, New Date(2024, 4, 2), 250, 80, 0)
        Azienda.Campo("VariabiliComuni", "N_transizione") = 960
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Dim f = Apri("M_MovimentiMae")
        Assert.Single(f.Controls.Find("Command2", True))
        Assert.Equal("80,00", Controllo(f, "Eurodare").Text)
    End Sub
End Class
