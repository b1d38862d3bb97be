Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 74 in the year-end closing (ChiusurPerFineEs), accounts' closing page (CCG):
''' the closing of the ticked rows leaves the work table empty.
''' </summary>
Public Class SvisteIssue74aTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The Nairobi project's bank balance of 300, loaded (ButtonCCG), ticked and closed
    ''' (Button3CCG) on a result account: the closing is posted and the work table is emptied, so
    ''' the row cannot be posted twice (the second close of the posting's recordset counted as a
    ''' failed posting, and every posted row stayed).</summary>
    <Fact>
    Public Sub LaChiusuraDeiContiSpuntatiSvuotaLaTabella()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (740, @p0, 'E.74', 'E.74', 10000001, 52, 'E.74', 4, 1)", "Risultato di chiusura")
        For Each riga In {New Object() {110, 31, 300, 0}, New Object() {220, 52, 0, 300}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7401, 1, @p0, @p0, @p1, @p2, 0, 10000001, 10000002, 1001, @p3, @p4, @p3, @p4, @p5, 2, 2)", New Date(2024, 6, 10), riga(0), riga(1), riga(2), riga(3), "Saldo banca")
        Next
        Dim f = Apri("ChiusurPerFineEs")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DcProgettoL", 10000002)
        Clic(f, "ButtonCCG")
        Dim g = CType(Controllo(f, "DataGridCCG"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("IDConto").Value) = 110).Cells("Sel")
        Azienda.Evento(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(g.CurrentCell.ColumnIndex, g.CurrentCell.RowIndex, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Azienda.Evento(CType(Controllo(f, "DCBLineCCG"), ComboBox), "OnKeyUp", New KeyEventArgs(Keys.F8))
        Scegli(f, "DCBLineCCG", 740)
        Controllo(f, "DescrizioneCCG").Text = "Chiusura conti"
        Controllo(f, "DataTransazione").Text = "31/12/2024"
        Clic(f, "Button3CCG")
        Assert.Equal("110:0-300 740:300-0", Movimenti(Ultima()))
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from [ChiusuraOng" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "]").Rows(0)(0)))
    End Sub
End Class
