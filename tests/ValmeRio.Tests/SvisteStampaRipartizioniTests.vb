Imports Xunit

''' <summary>
''' Slips in the prints of the splits and of the currency ledger: the summary of the
''' splits (StampaRipartizioni, as RipartizioneSpese opens it).
''' </summary>
Public Class SvisteStampaRipartizioniTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A cost of 100 split in part to another project: the summary of the splits
    ''' (Command1) stores with each row of the split the total of its origin, 100.</summary>
    <Fact>
    Public Sub IlRiepilogoDelleRipartizioniHaIlTotaleDellOrigine()
        Dim db = Ditta.Db
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 60, @p3, @p3, 1001, @p4, @p5, @p4, @p5, @p6, 1, 1)"
        Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
        For Each r In {New Object() {960, 400, 10000001, 100, 0}, New Object() {960, 100, 10000001, 0, 100},
                       New Object() {961, 400, 10000001, 0, 40}, New Object() {961, 400, 10000002, 40, 0}}
            Azienda.Sql(db, Riga, r(0), New Date(2024, 7, 2), r(1), r(2), r(3), r(4), "Cancelleria")
        Next
        Azienda.Sql(db, "insert into PartitaDoppiaRipartizioni (NumeroTransazione, IdSede, NumeroTransazioneOrigine, IdSedeOrigine) values (961, 1, 960, 1)")
        Dim f = Apri("StampaRipartizioni")
        Controllo(f, "Datainizio").Text = "01/07/2024"
        Controllo(f, "Datafine").Text = "31/07/2024"
        Clic(f, "Command1")
        Dim totali = Azienda.Sql("CoGeDatiTemp", "select Totale from RiepilogoRipartizioni where NumeroTransazione = 961").Rows.Cast(Of DataRow)
        Assert.Equal({"100", "100"}, totali.Select(Function(x) CDec(x(0)).ToString("0")))
    End Sub
End Class
