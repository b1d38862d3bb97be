Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The journal correction (Contabilità > Correzione Contabilità) on the company of Contabilita: a
''' transaction is picked in its list and opened in M_Partitadoppia_errori, whose grid edits the
''' amounts of its lines.
''' </summary>
Public Class CorrezioneContabilitaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A euro amount typed into a line of the grid ("Edit Currency/Euro") is saved to the line.</summary>
    <Fact>
    Public Sub UnImportoCorrettoNellaGrigliaSiSalva()
        For Each riga In {New Object() {100, 50, 0}, New Object() {110, 0, 50}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (700, 1, @p0, @p0, @p1, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)",
                        New Date(2024, 3, 20), riga(0), riga(1), riga(2), "Giro banche")
        Next
        Dim elenco = Apri("correzione_contabilità")
        Controllo(elenco, "Text1").Text = "700"
        Scegli(elenco, "DataCombo1", 1)
        Dim g1 = CType(Controllo(elenco, "DataGrid1"), DataGridView)
        g1.CurrentCell = g1.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("NumeroTransazione").Value) = 700).Cells(0)
        Azienda.Evento(g1, "OnDoubleClick", EventArgs.Empty)
        Clic(elenco, "Command3")
        Dim f = Azienda.Maschera("M_Partitadoppia_errori")
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        Dim banca = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CDec(r.Cells("euroDepositi").Value) = 50)
        g.CurrentCell = banca.Cells("euroDepositi")
        Azienda.Evento(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(g.CurrentCell.ColumnIndex, banca.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        g.EditingControl.Text = "80"
        g.EndEdit()
        Assert.Equal("100:80-0 110:0-50", Movimenti(700))
    End Sub
End Class
