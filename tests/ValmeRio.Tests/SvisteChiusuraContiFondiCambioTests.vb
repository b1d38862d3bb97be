Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the year-end closing (ChiusurPerFineEs): the closing of the ticked rows
''' of the accounts' closing page (CCG) leaves the work table empty, and the exchange-difference
''' funds' page counts the credits of the C.II.5.I groups.
''' </summary>
Public Class SvisteChiusuraContiFondiCambioTests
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
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("IDConto").Value) = 110 AndAlso CInt(r.Cells("IdValuta").Value) = 1001).Cells("Sel")
        Azienda.Evento(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(g.CurrentCell.ColumnIndex, g.CurrentCell.RowIndex, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Azienda.Evento(Controllo(f, "DCBLineCCG"), "OnKeyUp", New KeyEventArgs(Keys.F8))
        Scegli(f, "DCBLineCCG", 740)
        Controllo(f, "DescrizioneCCG").Text = "Chiusura conti"
        Controllo(f, "DataTransazione").Text = "31/12/2024"
        Clic(f, "Button3CCG")
        Assert.Equal("110:0-300 740:300-0", Movimenti(Ultima()))
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from [ChiusuraOng" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "]").Rows(0)(0)))
    End Sub

    ''' <summary>Exchange-difference funds' page (Button22, Button23): the Nairobi project, with an
    ''' unrealised difference, has 1000 KES in the bank and 500 KES of credits in group C.II.5.I.1,
    ''' credits of 1500 KES (the group was matched with = against a pattern, and its 500 were left
    ''' out).</summary>
    <Fact>
    Public Sub ICreditiDelGruppoCII5ISiContanoNeiCrediti()
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtili where id in (26, 27)")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (id, IDConto, Description) values (26, 200, @p0), (27, 210, @p1)", "Fondo rischi cambio", "Differenze non realizzate")
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (74, 'C.II.5.I.1', @p0, 'A', 3)", "Crediti in valuta")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (741, @p0, 'C.II.5.I.1', 'C.II.5.I.1', 10000001, 74, 'C.II.5.I.1', 3, 1)", "Crediti KES")
        For Each riga In {New Object() {110, 31, 1000, 0, 8, 0}, New Object() {741, 74, 500, 0, 4, 0}, New Object() {210, 52, 0, 250, 0, 250}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7402, 1, @p0, @p0, @p1, @p2, 0, 10000001, 10000002, 1002, @p3, @p4, @p5, @p6, @p7, 2, 2)", New Date(2024, 11, 30), riga(0), riga(1), riga(2), riga(3), riga(4), riga(5), "Crediti KES")
        Next
        Dim f = Apri("ChiusurPerFineEs")
        Clic(f, "Button22")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Clic(f, "Button23")
        Assert.Equal({1500D}, Azienda.Sql(Ditta.Db, "select Crediti from [UtilizzaFdoCambi" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "] where IdValuta = 1002").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
    End Sub
End Class
