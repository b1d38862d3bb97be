' Seeds one contact type with two suppliers, each owning one invoice and one payment, then presses
' Z on Alfa's row in the invoice-locking form. It checks the Bloccata flag in both tables: only
' Alfa's records, id 7001, are locked.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in frmBloccaFatture (locking the invoices of a contact).
''' </summary>
Public Class SvisteBloccaFattureTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>frmBloccaFatture: Z on a supplier's row locks that supplier's invoices and their
    ''' payments, and leaves alone another supplier's invoice whose id is the first one's contact id.</summary>
    <Fact>
    Public Sub ZBloccaIPagamentiDelFornitoreENonQuelliDiUnAltro()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) values (66, @p0)", "Fornitori 66")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (6601, @p0, 66)", "Fornitore Alfa")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (6602, @p0, 66)", "Fornitore Beta")
        Azienda.Sql(db, "insert into fornitoridebiti (IdDebito, IDFornitore, NumeroFattura, Descrizione, ImportoDebito) values (7001, 6601, '1', @p0, 100)", "Alfa")
        ' Beta's invoice is given IdDebito 6601, the same number as Alfa's IdContatto, so a lock
        ' that matched invoice ids against the contact id would wrongly reach this row.
        Azienda.Sql(db, "insert into fornitoridebiti (IdDebito, IDFornitore, NumeroFattura, Descrizione, ImportoDebito) values (6601, 6602, '2', @p0, 200)", "Beta")
        Azienda.Sql(db, "insert into fornitoripagamenti (IdDebito, IdFornitore, ImportoPagamento) values (7001, 6601, 100)")
        Azienda.Sql(db, "insert into fornitoripagamenti (IdDebito, IdFornitore, ImportoPagamento) values (6601, 6602, 200)")
        Dim f = Apri("FrmBloccaFatture")
        Scegli(f, "DataCombo1", 66)
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        ' The grid's new-row placeholder is skipped before CInt reads IdDebito, since that row has
        ' no value to convert.
        Dim riga = g.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("IdDebito").Value) = 7001)
        g.CurrentCell = riga.Cells(1)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnKeyUp", New KeyEventArgs(Keys.Z)))
        Dim fatture = Azienda.Sql(db, "select IdDebito, Bloccata from fornitoridebiti where IdDebito in (7001, 6601) order by IdDebito")
        Dim pagamenti = Azienda.Sql(db, "select IdDebito, Bloccata from fornitoripagamenti where IdDebito in (7001, 6601) order by IdDebito")
        ' With rows ordered by IdDebito, the expected string is "6601:False 7001:True": Beta's
        ' invoice untouched, Alfa's locked.
        Assert.Equal("6601:False 7001:True", String.Join(" ", fatture.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & CBool(r(1)))))
        ' A payment row the lock never touched may hold null in Bloccata, so DBNull is read as
        ' False here. The invoices' assertion has no such guard.
        Assert.Equal("6601:False 7001:True", String.Join(" ", pagamenti.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & CBool(If(IsDBNull(r(1)), False, r(1))))))
    End Sub
End Class
