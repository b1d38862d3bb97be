Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the supplier payments: the list to prepare (PagamentiEmissione) and the
''' batch's supplier grid (PagamentiEmissione2, as PagamentiDistintaModifica opens it).
''' </summary>
Public Class SvistePagamentiFornitoriTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = True
    End Sub

    ''' <summary>An instalment already issued in a batch (Emetti = 1) that is still in this
    ''' computer's working table stays blocked when the list opens again (the release of the working
    ''' table ran after the block and freed it, so it could be paid twice).</summary>
    <Fact>
    Public Sub LaRataEmessaRestaBloccataRiaprendoLaLista()
        Dim tabella = "FornitoriPreparaPagamenti" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql(Ditta.Db, "create table " & tabella & " (IdScadenziario int)")
        Azienda.Sql(Ditta.Db, "insert into fornitoripagamenti (IdFornitore, ImportoPagamento, ImportoPagato, Bloccata) values (56, 80, 0, 0)")
        Dim id = CInt(Azienda.Sql(Ditta.Db, "select max(ID) from fornitoripagamenti").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "insert into " & tabella & " (IdScadenziario) values (@p0)", id)
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdScadenziario, IdFornitore, ImportoPagamento, Emetti, Pagato, Presentata) values (560, @p0, 56, 80, 1, 0, 0)", id)
        Apri("PagamentiEmissione")
        Assert.True(CBool(Azienda.Sql(Ditta.Db, "select Bloccata from fornitoripagamenti where ID = @p0", id).Rows(0)(0)))
    End Sub

    ''' <summary>In the batch's supplier grid the account number and the CIN typed are saved as
    ''' typed, leading zeros kept: 000099 and X, not 99 and not an empty text (the numeric round
    ''' trip dropped the zeros, and the CIN column, named CIN, was tested as "cin").</summary>
    <Fact>
    Public Sub ContoECinDelFornitoreSiSalvanoComeScritti()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, CCORRENTE, cin) values (57, @p0, '11', 'A')", "Fornitore 57")
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdFornitore, IDBanca, IdValuta, ImportoPagamento, Emetti, Pagato, Presentata) values (570, 57, 100, 1001, 50, 1, 0, 0)")
        Clic(Apri("Avvio_Scadenziario"), "Command14")
        Dim d = Azienda.Maschera("PagamentiDistintaModifica")
        Dim g = CType(Controllo(d, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("NumeroDistinta").Value) = 570).Cells("NumeroDistinta")
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Clic(d, "Command2")
        Dim g3 = CType(Controllo(Azienda.Maschera("PagamentiEmissione2"), "DataGrid3"), DataGridView)
        For Each valore In {New String() {"CCORRENTE", "000099"}, New String() {"CIN", "X"}}
            Dim cella = g3.Rows(0).Cells(valore(0))
            g3.CurrentCell = cella
            cella.Value = valore(1)
            Azienda.ModaliChiuse(Sub() Azienda.Evento(g3, "OnCellEndEdit", New DataGridViewCellEventArgs(cella.ColumnIndex, 0)))
        Next
        Dim c = Azienda.Sql(Ditta.Db, "select CCORRENTE, cin from contatti where IdContatto = 57").Rows(0)
        Assert.Equal("000099 X", String.Join(" ", c.ItemArray))
    End Sub

    ''' <summary>A batch not yet presented, picked in PagamentiDistintaModifica, has no transaction:
    ''' the transaction number is 0, not the one left by an earlier job (its column was missing from
    ''' the list, so the read failed and the old number stayed).</summary>
    <Fact>
    Public Sub LaDistintaSceltaNonTieneLaTransazionePrecedente()
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdFornitore, IDBanca, IdValuta, ImportoPagamento, Emetti, Pagato, Presentata) values (9501, 9500, 100, 1001, 50, 1, 0, 0)")
        Azienda.Campo("VariabiliComuni", "N_transizione") = 9500.0
        Distinta(9501)
        Assert.Equal(0.0, CDbl(Azienda.Campo("VariabiliComuni", "N_transizione")))
    End Sub

    ''' <summary>The Z key in the payments' grid of a batch flags for issue the payments of that
    ''' batch only: those of another batch stay unflagged.</summary>
    <Fact>
    Public Sub IlTastoZSegnaSoloLaDistintaAperta()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà) values (9500, @p0)", "Fornitore 9500")
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdFornitore, IDBanca, IdValuta, IdValutaOR, ImportoPagamento, Emetti, Pagato, Presentata) values (9502, 9500, 100, 1001, 1001, 50, 0, 0, 0), (9503, 9500, 100, 1001, 1001, 50, 0, 0, 0)")
        Clic(Distinta(9502), "Command2")
        Dim g = CType(Controllo(Azienda.Maschera("PagamentiEmissione2"), "DataGrid1"), DataGridView)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnKeyUp", New KeyEventArgs(Keys.Z)))
        Assert.Equal("9502:True 9503:False", String.Join(" ", Azienda.Sql(Ditta.Db, "select NumeroDistinta, Emetti from FornitoriEmettiPagamenti where NumeroDistinta in (9502, 9503) order by NumeroDistinta").Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1))))
    End Sub

    ''' <summary>The document type typed in the batch's foreign payments grid (DataGridCVS) is saved:
    ''' 381, not the 380 it had (its check left the handler before the save).</summary>
    <Fact>
    Public Sub IlTipoDocumentoDellaValutariaSiSalva()
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdFornitore, IDBanca, IdValuta, ImportoPagamento, Emetti, Pagato, Presentata, TipoDocS) values (9504, 9500, 100, 1001, 50, 1, 0, 0, '380')")
        Clic(Distinta(9504), "Command2")
        Dim g = CType(Controllo(Azienda.Maschera("PagamentiEmissione2"), "DataGridCVS"), DataGridView)
        Dim cella = g.Rows(0).Cells("TipoDocS")
        g.CurrentCell = cella
        cella.Value = "381"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(cella.ColumnIndex, 0)))
        Assert.Equal("381", CStr(Azienda.Sql(Ditta.Db, "select TipoDocS from FornitoriEmettiPagamenti where NumeroDistinta = 9504").Rows(0)(0)))
    End Sub

    ''' <summary>Opens the list of batches (Scadenziario Command14) and picks batch numero with a
    ''' double-click, as a user does; gives back the list.</summary>
    Private Function Distinta(numero As Integer) As Form
        Clic(Apri("Avvio_Scadenziario"), "Command14")
        Dim d = Azienda.Maschera("PagamentiDistintaModifica")
        Dim g = CType(Controllo(d, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("NumeroDistinta").Value) = numero).Cells("NumeroDistinta")
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Return d
    End Function
End Class
