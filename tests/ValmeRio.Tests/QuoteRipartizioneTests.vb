' Checks that correcting one transaction of a split cost shows each row's share as a percentage of
' the origin. Origin 920 books 60 and 40 on account 400 against 100 from account 100. Transactions
' 921, 922 and 923 are linked to 920 in PartitaDoppiaRipartizioni. The correction, opened for 922
' through Correggi_Contabilità, must list QuotaPR values 30, 70 and 100.
Imports System.Windows.Forms
Imports Xunit

Partial Public Class RipartizioniCorrezioniTests
    ''' <summary>The correction of a cost split over several rows (M_RipartisciCorMR from
    ''' Correggi_Contabilità) shows each share as its part of the origin: 30 and 70 of 100, not 0.</summary>
    <Fact>
    Public Sub LeQuoteDiUnaRipartizioneSuPiuRigheSonoPercentuali()
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 60, @p3, @p3, 1001, @p4, @p5, @p4, @p5, @p6, 1, 1)"
        For Each r In {New Object() {920, 400, 10000001, 60, 0}, New Object() {920, 400, 10000001, 40, 0}, New Object() {920, 100, 10000001, 0, 100},
                       New Object() {921, 400, 10000001, 0, 100}, New Object() {922, 400, 10000002, 30, 0}, New Object() {923, 400, 10000002, 70, 0}}
            Azienda.Sql(Ditta.Db, Riga, r(0), New Date(2024, 7, 2), r(1), r(2), r(3), r(4), "Cancelleria ripartita")
            ' Only transactions after 920 are recorded as splits of 920; the origin itself gets no
            ' link.
            If CInt(r(0)) > 920 Then Azienda.Sql(Ditta.Db, "insert into PartitaDoppiaRipartizioni (NumeroTransazione, IdSede, NumeroTransazioneOrigine, IdSedeOrigine) values (@p0, 1, 920, 1)", r(0))
        Next
        ' Transaction 922 of office 1 is the one the correction opens; both are set as Double.
        Azienda.Campo("VariabiliComuni", "N_transizione") = 922.0
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim f = Azienda.Maschera("M_RipartisciCorMR")
        ' The form's activation is raised by hand, as showing it would, before its grid is read.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(f, "OnActivated", EventArgs.Empty))
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        ' Shares are compared in numeric order, so the grid's row order doesn't matter.
        Assert.Equal({"30", "70", "100"}, g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CDec(r.Cells("QuotaPR").Value).ToString("0")).OrderBy(Function(q) CInt(q)))
    End Sub
End Class
