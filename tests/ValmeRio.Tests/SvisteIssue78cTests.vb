Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 78 in the purchases form (GestioneAcquisti_14), the exchange differences by the
''' exchange office's rates (Applica_UICDifC) and the agency balance's view
''' (StampaBilancioPdCAgenzia): a first payment with no counterpart account was posted all the
''' same, an emptied extra deposit stopped the net total, every year of a currency took the last
''' year's rate, and with an area chosen an account listed under two areas was summed twice.
''' </summary>
Public Class SvisteIssue78cTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from contatti where IdContatto = 700").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (300, @p0, 'D.7.1', 'D.7.1', 10000001, 52, 'D.07', 2, 1)", "Fornitori")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
            Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) values (2, @p0, 300, 300)", "Fornitori")
            Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (700, @p0, 2)", "Cartoleria Rossi")
        End If
    End Sub

    ''' <summary>Fills the purchases form as a user buying stationery in euro for the NGO does.</summary>
    Private Shared Function Acquisto(data As String) As Form
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "GestioneAcquisti", True))
        Dim f = Azienda.Maschera("GestioneAcquisti_14")
        Scegli(f, "DataCombo1", 700)
        Scegli(f, "DCProgetto", 10000001)
        Scegli(f, "DCBItemBLine", 400)
        Scegli(f, "DataCombo4", 1001)
        Controllo(f, "DataAcquisti").Text = data
        Controllo(f, "DataReport").Text = data
        Controllo(f, "Eurodepositi").Text = "120"
        Controllo(f, "CampoDes").Text = "Carta e penne"
        Return f
    End Function

    ''' <summary>A purchase with a first payment of 50 but no account to pay it from: the save warns
    ''' and posts nothing (it warned, then posted the purchase all the same).</summary>
    <Fact>
    Public Sub UnPagamentoSenzaContoNonRegistraLAcquisto()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Acquisto("18/03/2024")
        Controllo(f, "Acconti").Text = "50"
        Dim messaggi = Clic(f, "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_MancaConto")), messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    ''' <summary>The user empties the extra deposit and confirms the first payment with Enter: the
    ''' net total is worked out, 120,00 (the empty box stopped it with an error).</summary>
    <Fact>
    Public Sub IlNettoSiCalcolaConLAccontoAggiuntivoVuoto()
        Dim f = Acquisto("18/03/2024")
        Controllo(f, "Acconti2").Text = ""
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Acconti"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal("120,00", Controllo(f, "EmolumentoNetto").Text)
    End Sub

    ''' <summary>KES lines of 2023 and 2024 revalued with the exchange office's rates (100 from
    ''' 2023, 200 from 2024): each year takes its own rate, 10 and 5 euro (both took the last
    ''' year's).</summary>
    <Fact>
    Public Sub OgniAnnoDiUnaValutaPrendeIlSuoCambio()
        Azienda.Campo("ApriDbSede", "NomePc") = "Prova78c"
        Azienda.Sql(Ditta.Db, "create table PartitaDoppiaDiffCambiProva78c (DataTransazione datetime NULL, DataFattura datetime NULL, IdValuta int NULL, idprogettorendiconto int NULL, idsedecompetenza int NULL, ImportoDepositi decimal(18,2) NULL, ImportoPrelievi decimal(18,2) NULL, EuroDepositiInforEuro decimal(18,4) NULL, EuroPrelieviInforEuro decimal(18,4) NULL)")
        For Each anno In {2023, 2024}
            Azienda.Sql(Ditta.Db, "insert into PartitaDoppiaDiffCambiProva78c (DataTransazione, DataFattura, IdValuta, idprogettorendiconto, idsedecompetenza, ImportoDepositi, ImportoPrelievi) values (@p0, @p0, 1002, 10000001, 1, 1000, 0)", New Date(anno, 6, 30))
            Azienda.Sql(Ditta.Db, "insert into CambiUic (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, @p2)", New Date(anno, 1, 1), New Date(anno, 12, 31), If(anno = 2023, 100, 200))
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestioneDifferenzecambi", "Applica_UICDifC", New Date(2023, 1, 1), New Date(2024, 12, 31), 0))
        Dim euro = Azienda.Sql(Ditta.Db, "select EuroDepositiInforEuro from PartitaDoppiaDiffCambiProva78c order by DataTransazione")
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
