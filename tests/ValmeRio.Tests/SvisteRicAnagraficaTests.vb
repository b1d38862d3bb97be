Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the contacts' search (Ric_anagrafica, from the contacts menu): a cell
''' edited in its grid is written to Contatti as typed.
''' </summary>
Public Class SvisteRicAnagraficaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Types a value in a cell of the contact's row and leaves the cell, as the user
    ''' does; returns what Contatti then holds in that column.</summary>
    Private Function Scrivi(contatto As Integer, colonna As String, testo As String) As String
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, ABI, CAP) values (@p0, @p1, @p2, '03069', '20121')", contatto, "Ferramenta " & contatto, "C" & contatto)
        Clic(Apri("Avvio_1"), "Command1")
        Clic(Azienda.Maschera("avvio_anagrafica"), "ComAnagr9")
        Dim g = CType(Controllo(Azienda.Maschera("Ric_anagrafica"), "DataGrid1"), DataGridView)
        Dim riga = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("IdContatto").Value) = contatto)
        g.CurrentCell = riga.Cells(colonna)
        riga.Cells(colonna).Value = testo
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(g.CurrentCell.ColumnIndex, riga.Index)))
        Return CStr(Azienda.Sql(Ditta.Db, "select " & colonna & " from contatti where IdContatto = @p0", contatto).Rows(0)(0))
    End Function

    ''' <summary>A bank's ABI code typed in the grid is stored (the column had no branch of its
    ''' own, so an empty string was written and the stored code was erased).</summary>
    <Fact>
    Public Sub LAbiScrittoNellaGrigliaSiSalva()
        Assert.Equal("05034", Scrivi(6001, "ABI", "05034"))
    End Sub

    ''' <summary>A postcode with a leading zero is stored as typed (it went through a Double and
    ''' was stored as 184).</summary>
    <Fact>
    Public Sub IlCapConLoZeroSiSalvaComeScritto()
        Assert.Equal("00184", Scrivi(6002, "CAP", "00184"))
    End Sub
End Class
