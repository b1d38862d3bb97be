Imports Xunit

''' <summary>
''' Slips in the exchange differences by the exchange office's rates (Applica_UICDifC)
''' and the agency balance's view (StampaBilancioPdCAgenzia): every year of a currency took the
''' last year's rate, and with an area chosen an account listed under two areas was summed twice.
''' The purchases form's slips are tested in RipartTests.
''' </summary>
Public Class SvisteCambiUicEBilancioAgenziaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>KES lines of 2023 and 2024 revalued with the exchange office's rates (100 from
    ''' 2023, 200 from 2024): each year takes its own rate, 10 and 5 euro (both took the last
    ''' year's).</summary>
    <Fact>
    Public Sub OgniAnnoDiUnaValutaPrendeIlSuoCambio()
        Azienda.Campo("ApriDbSede", "NomePc") = "ProvaCambi"
        Azienda.Sql(Ditta.Db, "create table PartitaDoppiaDiffCambiProvaCambi (DataTransazione datetime NULL, DataFattura datetime NULL, IdValuta int NULL, idprogettorendiconto int NULL, idsedecompetenza int NULL, ImportoDepositi decimal(18,2) NULL, ImportoPrelievi decimal(18,2) NULL, EuroDepositiInforEuro decimal(18,4) NULL, EuroPrelieviInforEuro decimal(18,4) NULL)")
        For Each anno In {2023, 2024}
            Azienda.Sql(Ditta.Db, "insert into PartitaDoppiaDiffCambiProvaCambi (DataTransazione, DataFattura, IdValuta, idprogettorendiconto, idsedecompetenza, ImportoDepositi, ImportoPrelievi) values (@p0, @p0, 1002, 10000001, 1, 1000, 0)", New Date(anno, 6, 30))
            Azienda.Sql(Ditta.Db, "insert into CambiUic (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, @p2)", New Date(anno, 1, 1), New Date(anno, 12, 31), If(anno = 2023, 100, 200))
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestioneDifferenzecambi", "Applica_UICDifC", New Date(2023, 1, 1), New Date(2024, 12, 31), 0))
        Dim euro = Azienda.Sql(Ditta.Db, "select EuroDepositiInforEuro from PartitaDoppiaDiffCambiProvaCambi order by DataTransazione")
        Assert.Equal({10D, 5D}, euro.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
    End Sub

    ''' <summary>The agency balance of area 4 for 2024, with an NGO account of ledger 1 listed under
    ''' areas 4 and 5 and 100 booked on it: its balance is 100 (the join to both areas gave
    ''' 200).</summary>
    <Fact>
    Public Sub UnContoInDueAreeSiContaUnaVoltaNelBilancioDellArea()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (7801, 'A.78', @p0, 'C', 1)", "Formazione")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7801, @p0, 'A.78.1', 'A.78.1', 10000001, 7801, 'A.78', 1, 1)", "Corsi")
        Azienda.Sql(db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 1, 1 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 1)", "Costi")
        Azienda.Sql(db, "insert into AreeBilanci (IdAreaBil, Descrizione) values (4, @p0), (5, @p1)", "Ong", "Raccolta")
        Azienda.Sql(db, "insert into AreaBilOng (IdConto, IdAreaBil) values (7801, 4), (7801, 5)")
        Azienda.Sql(db, "insert into AreaBilProgetti (Idprogetto, IdAreaBil) values (10000001, 4)")
        Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7801, 1, @p0, @p0, 7801, 7801, 10000001, 10000001, 1001, 100, 0, 100, 0, @p1, 1, 1)", New Date(2024, 4, 10), "Corso")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "PartitaDoppia"
        Azienda.Campo("VariabiliComuni", "Id_Area") = 4.0
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestioneBilanci", "StampaBilancioPdCAgenzia", New Date(2024, 1, 1), New Date(2024, 12, 31), 0.0, "Euro", 0.0, 0, 0.0, "", 0.0, -1, 0))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Area") = 0.0
        End Try
        Assert.Equal(100D, CDec(Azienda.Sql(db, "select sum(Saldo) from EstrazioneBilancioRpt where IdGruppi = 'A.78'").Rows(0)(0)))
    End Sub
End Class
