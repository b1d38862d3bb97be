Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the correction of a head-office payslip (BustePagaHQCorr): deleting one
''' of its charges lines (BustePagaHQCorr.7) and clearing the quantity of a line
''' (BustePagaHQCorr.3).
''' </summary>
Public Class SvisteBustePagaHQCorrTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A saved payslip of Mario Verdi, slip 7001 of office 1: his debt line of 300 and
    ''' three charges lines on the salaries account, the third with a deduction; the correction
    ''' form opened on it, as ChiamaCorrezioneContabilit_ opens it.</summary>
    Private Function ApriBusta() As Form
        Dim db = Ditta.Db
        Azienda.Sql(db, "delete from conti where IdConto in (7001, 7002)")
        Azienda.Sql(db, "delete from contatti where IdContatto = 7001")
        Azienda.Sql(db, "delete from BustePaga2024 where NumeroTransazione = 7001")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7001, @p0, 'D.07.70', 'D.07.70', 10000001, 52, 'D.07', 4, 1)", "Stipendi")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (7002, @p0, 'D.07.71', 'D.07.71', 10000001, 52, 'D.07', 2, 1)", "Debiti verso dipendenti")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica, IdSede) values (7001, @p0, 'B7001', 4, 1)", "Mario Verdi")
        Dim riga = "insert into BustePaga2024 (NumeroTransazione, IdSede, IdProg, IdTipoR, IdStato, Ordine, DataTransazione, DataReport, DataFattura, IDConto, IDContoCp, IdProgetto, IDContatto, IdProgettoRendiconto" &
                   ", IdValuta, idGruppo, IdSedeCompetenza, idSedeAmm, Description, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Spunta, Correzione, Definito, Quantita, Prezzo, Acconti, Pagamento)" &
                   " values (7001, 1, @p0, @p1, 1, @p2, @p3, @p3, @p3, @p4, 0, 10000001, @p5, 10000001, 1001, 52, 1, 1, @p6, @p7, @p8, @p7, @p8, 0, 0, 0, @p9, @p10, 0, 0)"
        Dim fine = New Date(2024, 3, 31)
        Azienda.Sql(db, riga, 1, 0, 0, fine, 7002, 7001, "Deb.Emol. Mario Verdi", 0, 300, 0, 0)
        Azienda.Sql(db, riga, 1, 99, 1, fine, 7001, 0, "Emolumento Mario Verdi", 100, 0, 1, 100)
        Azienda.Sql(db, riga, 2, 99, 1, fine, 7001, 0, "Emolumento Mario Verdi", 150, 0, 3, 50)
        Azienda.Sql(db, riga, 3, 99, 1, fine, 7001, 0, "Emolumento Mario Verdi", 80, 30, 1, 110)
        Azienda.Campo("VariabiliComuni", "N_transizione") = 7001
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Return Apri("BustePagaHQCorr")
    End Function

    Private Shared Function Riga(g As DataGridView, ordine As Integer, prog As Integer) As DataGridViewRow
        Return g.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("Ordine").Value) = ordine AndAlso CInt(r.Cells("IdProg").Value) = prog)
    End Function

    Private Function Righe(colonne As String) As String
        Dim t = Azienda.Sql(Ditta.Db, "select " & colonne & " from TempLggBusta" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " where Ordine = 1 order by IdProg, IdTransazione")
        Return String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0"), CStr(v))))))
    End Function

    ''' <summary>BustePagaHQCorr.7: deleting the third charges line adds its amounts once to the
    ''' first line, deduction and all, and leaves the second line numbered 2.</summary>
    <Fact>
    Public Sub CancellareLaTerzaRigaDegliOneriLaSommaUnaVoltaAllaPrima()
        Dim f = ApriBusta()
        Dim g = CType(Controllo(f, "DGBustaPaga"), DataGridView)
        g.CurrentCell = Riga(g, 1, 3).Cells("Description")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty))
        IdPagamentoNulloTests.Si(Sub() CType(Controllo(f, "BPNCommand3"), Button).PerformClick())
        Assert.Equal("1:180:30 2:150:0", Righe("IdProg, EuroDepositi, EuroPrelievi"))
    End Sub

    ''' <summary>BustePagaHQCorr.3: a quantity cleared in the grid is stored as 1, and the price
    ''' and the grid follow it.</summary>
    <Fact>
    Public Sub UnaQuantitaCancellataValeUnoAncheNellaGriglia()
        Dim f = ApriBusta()
        Dim g = CType(Controllo(f, "DGBustaPaga"), DataGridView)
        Dim r = Riga(g, 1, 2)
        Dim colonna = g.Columns("Quantita").Index
        g.CurrentCell = r.Cells(colonna)
        Azienda.Evento(g, "OnCellBeginEdit", New DataGridViewCellCancelEventArgs(colonna, r.Index))
        r.Cells(colonna).Value = DBNull.Value
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(colonna, r.Index)))
        Assert.Equal("1:1:100 2:1:150 3:1:110", Righe("IdProg, Quantita, Prezzo"))
        Assert.Equal(1D, CDec(Riga(g, 1, 2).Cells("Quantita").Value))
    End Sub
End Class
