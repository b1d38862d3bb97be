Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in deleting a journal entry (CancellaPn) and in the payslips' payments
''' correction list (CorrezioneBustePagaPagamenti).
''' </summary>
Public Class SvisteCancellaPnEPagamentiBusteTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Deleting an entry (CancellaPn) that registered a debit note unlinks the note and
    ''' clears its date, so it can be registered again (the date's update was overwritten before it
    ''' ran, and the note kept its date).</summary>
    <Fact>
    Public Sub CancellandoUnaRegistrazioneLaNotaDiDebitoPerdeLaData()
        For Each riga In {New Object() {110, 31, 300, 0}, New Object() {220, 52, 0, 300}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7611, 1, @p0, @p0, @p1, @p2, 0, 10000001, 10000002, 1001, @p3, @p4, @p3, @p4, @p5, 2, 2)", New Date(2024, 6, 10), riga(0), riga(1), riga(2), riga(3), "Nota registrata")
        Next
        Azienda.Sql(Ditta.Db, "insert into NoteDiDebito (IDNota, IDConto, DataNotaDebito, IdNumeroTransazioneRegistrato, IdSedeRegistrato) values (7611, 100, @p0, 7611, 1)", New Date(2024, 6, 10))
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "partitadoppia"
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("Controlla_primanota", "CancellaPn", 7611.0, 1.0))
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where NumeroTransazione = 7611").Rows(0)(0)))
        Dim nota = Azienda.Sql(Ditta.Db, "select IdNumeroTransazioneRegistrato, DataNotaDebito from NoteDiDebito where IDNota = 7611").Rows(0)
        Assert.Equal(0, CInt(nota(0)))
        Assert.True(IsDBNull(nota(1)))
    End Sub

    ''' <summary>The payslips' payments correction, opened with Not paid ticked (Check1): a 1000 payslip
    ''' settled by two payments of 500 is not listed, one paid 400 of 1000 is (each payment was
    ''' compared alone with the whole net, so the settled payslip showed twice).</summary>
    <Fact>
    Public Sub UnaBustaSaldataInDueVolteNonEDaPagare()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (7621, @p0, '', 4)", "Dipendente Rate")
        For Each busta In {7621, 7622}
            Azienda.Sql(Ditta.Db, "insert into bustetesta (IdBusta, IDContatto, Debito_Credito, DataBusta, DataReport, IdValuta, NumeroTransazione, NettoInBusta, AltreTrattenute, idsedelocale) values (@p0, 7621, 'Debito', @p1, @p1, 1001, @p0, 1000, 0, 2)", busta, New Date(2024, 3, 15))
        Next
        For Each pagamento In {New Object() {7621, 500}, New Object() {7621, 500}, New Object() {7622, 400}}
            Azienda.Sql(Ditta.Db, "insert into busteTestaPagamento (IDbusta, DataPagamento, ImportoPrelievi, EuroPrelievi) values (@p0, @p1, @p2, @p2)", pagamento(0), New Date(2024, 3, 31), pagamento(1))
        Next
        Dim f = Apri("CorrezioneBustePagaPagamenti_14")
        Assert.True(CType(Controllo(f, "Check1"), CheckBox).Checked)
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        Dim buste = g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso Not IsDBNull(r.Cells("IDbusta").Value) AndAlso CInt(r.Cells("IDbusta").Value) > 7620).Select(Function(r) CInt(r.Cells("IDbusta").Value))
        Assert.Equal({7622}, buste)
    End Sub
End Class
