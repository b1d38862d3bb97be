Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the correction of a split over several rows (M_RipartisciCorMR, as
''' Correggi_Contabilità opens it), on the company of Contabilita with a cost account and the
''' transit account of the splits.
''' </summary>
Public Class SvisteCorrezioneRipartizioneEMastriTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from conti where IdConto = 500").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
            ' The transit account of the splits (TabellaContiUtili 16).
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (500, @p0, 'D.7.9', 'D.7.9', 10000001, 52, 'D.07', 2, 1)", "Transitorio")
            Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 500, @p0)", "Transitorio")
        End If
    End Sub

    ''' <summary>Posts a split cost as the split posts it: the origin, its reversal and the
    ''' shares, each row (number, account, project, deposits, withdrawals), the others linked to
    ''' the first; then opens the correction of the given share and returns its form.</summary>
    Private Function Correzione(quota As Integer, ParamArray righe As Object()) As Form
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 60, @p3, @p3, 1001, @p4, @p5, @p4, @p5, @p6, 1, 1)"
        Dim origine = CInt(righe(0)(0))
        For Each r As Object() In righe
            Azienda.Sql(Ditta.Db, Riga, r(0), New Date(2024, 7, 2), r(1), r(2), r(3), r(4), "Cancelleria ripartita")
        Next
        For Each n In righe.Select(Function(r) CInt(r(0))).Where(Function(x) x <> origine).Distinct()
            Azienda.Sql(Ditta.Db, "insert into PartitaDoppiaRipartizioni (NumeroTransazione, IdSede, NumeroTransazioneOrigine, IdSedeOrigine) values (@p0, 1, @p1, 1)", n, origine)
        Next
        Azienda.Campo("VariabiliComuni", "N_transizione") = CDbl(quota)
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim f = Azienda.Maschera("M_RipartisciCorMR")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(f, "OnActivated", EventArgs.Empty))
        Return f
    End Function

    ''' <summary>With the full budget (Option12) and a share's project chosen, the accounts listed
    ''' are only of mastro 1 or 4, of the common project too: the bank (mastro 3) and the transit
    ''' account (mastro 2) stay out (the mastro filter bound only to the chosen project's group of
    ''' the OR).</summary>
    <Fact>
    Public Sub IContiDelProgettoComuneSonoSoloDiMastroUnoOQuattro()
        Dim f = Correzione(942, New Object() {940, 400, 10000001, 60, 0}, New Object() {940, 400, 10000001, 40, 0}, New Object() {940, 100, 10000001, 0, 100},
                           New Object() {941, 400, 10000001, 0, 100}, New Object() {942, 400, 10000002, 40, 0}, New Object() {943, 400, 10000002, 60, 0})
        Azienda.ModaliChiuse(Sub() Scegli(f, "DcProgetto", 10000002))
        Azienda.ModaliChiuse(Sub() CType(Controllo(f, "Option12"), RadioButton).Checked = True)
        Dim conti = CType(CType(Controllo(f, "DcBItem"), ComboBox).DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("idconto"))).ToList()
        Assert.Contains(400, conti)
        Assert.DoesNotContain(100, conti)
        Assert.DoesNotContain(500, conti)
    End Sub

    ''' <summary>Saving the correction of a three-line cost split in thirds posts each share for
    ''' its own amount: 10.01 and 20.02 of 30.03, not 10.02 and 20.01 (each line was rounded on its
    ''' own and the cent left over was never put back).</summary>
    <Fact>
    Public Sub LaCorrezioneRiportaIlCentesimoDiArrotondamento()
        Dim righe As New List(Of Object())
        For i = 1 To 3
            righe.Add(New Object() {950, 400, 10000001, 10.01D, 0D})
        Next
        righe.Add(New Object() {950, 100, 10000001, 0D, 30.03D})
        righe.Add(New Object() {951, 400, 10000001, 0D, 30.03D})
        righe.Add(New Object() {952, 400, 10000002, 10.01D, 0D})
        righe.Add(New Object() {953, 400, 10000002, 20.02D, 0D})
        Dim f = Correzione(952, righe.ToArray())
        Clic(f, "Command2")
        Dim somma = Function(n As Integer) CDec(Azienda.Sql(Ditta.Db, "select sum(eurodepositi - europrelievi) from partitadoppia where numerotransazione = @p0 and idconto = 400", n).Rows(0)(0)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        Assert.Equal("10.01 20.02", somma(952) & " " & somma(953))
    End Sub

    ''' <summary>The increases and decreases view of the ledgers by currency (F_ExpStrAperturaCurr,
    ''' as PreparaMastri_AccesCurr calls it) gives a group moved in the period with no opening
    ''' entry its balance, 75, not NULL (the missing opening made the sum NULL).</summary>
    <Fact>
    Public Sub SenzaAperturaIlSaldoDelleVariazioniEUnNumero()
        ' The ledgers' form with no filter chosen: no project, office or currency.
        For Each nome In {"Id_Progetto", "Id_sede", "Id_SedeAmm", "Id_Valuta"}
            Azienda.Campo("VariabiliComuni", nome) = 0.0
        Next
        Azienda.Campo("VariabiliComuni", "Escluso") = False
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareBLoco, AvereBLoco, Description, IdSedeCompetenza, IdSedeAmm) values (960, 1, @p0, @p0, 400, 60, 10000001, 10000001, 1001, 75, 0, 75, 0, 75, 0, @p1, 1, 1)", New Date(2024, 8, 5), "Toner")
        Assert.True(CBool(Azienda.Chiama("MastriXLS", "F_ExpStrAperturaCurr", New Date(2024, 8, 1), New Date(2024, 8, 31))))
        Dim r = Azienda.Sql(Ditta.Db, "select saldo from ExpRiepVar" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " where Gruppi = @p0", "Servizi")
        Assert.Equal("75", String.Join(" ", r.Rows.Cast(Of DataRow).Select(Function(x) If(IsDBNull(x(0)), "NULL", CDec(x(0)).ToString("0")))))
    End Sub

    ''' <summary>The groups that a ledger query of March 2031 (a function of MastriXLS) lists with the
    ''' payables flag alone (Pay), on a payable of 30 and a bank's 20 of that month.</summary>
    Private Function GruppiDeiDebiti(funzione As String) As String()
        If Azienda.Sql(Ditta.Db, "select * from conti where IdConto = 9320").Rows.Count = 0 Then
            Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (93, 'D.93', @p0, 'P', 2)", "Debiti")
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (9320, @p0, 'D.93.1', 'D.93.1', 10000001, 93, 'D.93', 2, 1)", "Fornitori")
            For Each r In {New Object() {9321, 9320, 93, 30}, New Object() {9322, 100, 31, 20}}
                Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p3, 10000001, 10000001, 1001, @p4, 0, @p4, 0, 1, 1)", r(0), New Date(2031, 3, 10), r(1), r(2), r(3))
            Next
        End If
        For Each nome In {"Id_Progetto", "Id_sede", "Id_SedeAmm", "Id_Valuta"}
            Azienda.Campo("VariabiliComuni", nome) = 0.0
        Next
        Azienda.Campo("VariabiliComuni", "ContoInizio") = ""
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Dim sql = CStr(Azienda.Chiama("MastriXLS", funzione, New Date(2031, 1, 1), New Date(2031, 3, 1), New Date(2031, 3, 31), False, False, False, False, True))
        Return Azienda.Sql(Ditta.Db, sql).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Gruppi"))).Distinct().ToArray()
    End Function

    ''' <summary>The balances by ledger (F_StrSaldiMastriXls) asked for payables alone list the
    ''' payable, not the bank (the filter chose the receivables' macro category).</summary>
    <Fact>
    Public Sub ISaldiDeiSoliDebitiElencanoIDebiti()
        Assert.Equal({"Debiti"}, GruppiDeiDebiti("F_StrSaldiMastriXls"))
    End Sub

    ''' <summary>The ledgers' lines (F_StrMastriXls) asked for payables alone list the payable, not
    ''' the bank (the filter chose the receivables' macro category).</summary>
    <Fact>
    Public Sub IMastriDeiSoliDebitiElencanoIDebiti()
        Assert.Equal({"Debiti"}, GruppiDeiDebiti("F_StrMastriXls"))
    End Sub
End Class
