' Seeds a supplier type, two contacts and one ledger line owned by contact 62, then walks the
' menus from Avvio_1 through avvio_anagrafica and Ric_anagrafica to reach the merge form. In its
' grid, contact 62 is ticked by a left click on its Sel cell, 61 is chosen in DCContatti and the
' merge is confirmed. The asserts read the database directly: the ledger line must name 61,
' ContattiRaggruppa must record 62 into 61, and 62 must be gone.
Imports System.Windows.Forms
Imports Xunit

' Basic tables > merge contacts (Anagrafica_unisci_14), opened the program's way.
Public Class UnisciContattiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A contact ticked in the grid is merged into the one chosen: its ledger line moves to the
    ''' chosen contact, the merge is recorded and the ticked contact is gone.</summary>
    <Fact>
    Public Sub UnContattoSpuntatoSiUnisceAQuelloScelto()
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) values (2, @p0, 100)", "Fornitori")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (61, @p0, 'F61', 2)", "Cartoleria Verdi")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (62, @p0, 'F62', 2)", "Cartoleria Verdi snc")
        ' The line belongs to 62, with an 80 withdrawal on account 100, so its IDContatto after
        ' the merge shows whether ledger lines follow the merged contact.
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, IDContatto, Badge, IdConto, EuroDepositi, EuroPrelievi, IdSede, Description) values (9101, @p0, 62, 'F62', 100, 0, 80, 1, @p1)", New Date(2024, 3, 1), "Carta")
        Clic(Apri("Avvio_1"), "Command1")
        Clic(Azienda.Maschera("avvio_anagrafica"), "ComAnagr9")
        Clic(Azienda.Maschera("Ric_anagrafica"), "Command6")
        Dim f = Azienda.Maschera("Anagrafica_unisci_14")
        Assert.True(f.Visible)

        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim riga = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("idContatto").Value) = 62)
        g.CurrentCell = riga.Cells("Sel")
        ' Setting CurrentCell does not raise CellMouseClick, so the click is delivered by hand
        ' with the Sel column and this row's own index for the form's handler to tick it.
        Azienda.Evento(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(g.CurrentCell.ColumnIndex, riga.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Scegli(f, "DCContatti", 61)
        Clic(f, "Command1")

        Assert.Equal(61, CInt(Azienda.Sql(Ditta.Db, "select IDContatto from partitadoppia where NumeroTransazione = 9101").Rows(0)(0)))
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select * from ContattiRaggruppa where idCancella = 62 and IdNuovo = 61").Rows.Count)
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "select * from contatti where IdContatto = 62").Rows.Count)
    End Sub
End Class
