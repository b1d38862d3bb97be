Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the manual payments (PagamentiEmissione3), on the company of Contabilita
''' with its Roma bank (account 100) as a SEPA bank in euro.
''' </summary>
Public Class SvistePagamentiManualiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Issuing a batch of two invoices of one German supplier, dated the same day, from
    ''' the bank grid (double-click, then Button1): both go to FornitoriEmettiPagamenti under one
    ''' payment number, the note names the date once, and the draft is left empty (the number was
    ''' drawn anew on each row, the date repeated, and rows of a state other than 1 were copied but
    ''' never deleted, so they would be issued again).</summary>
    <Fact>
    Public Sub LaDistintaEmetteUnPagamentoPerFornitoreESvuotaLaBozza()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into stati (DescStato, IdNazionaleStato, SEPA) values (@p0, 'IT', 1)", "Italia")
        Azienda.Sql(db, "insert into stati (DescStato, IdNazionaleStato, SEPA) values (@p0, 'DE', 1)", "Germania")
        Dim germania = CInt(Azienda.Sql(db, "select IdStato from stati where IdNazionaleStato = 'DE'").Rows(0)(0))
        Azienda.Sql(db, "insert into BancheSedi (nomeconto, IDConto, IDProgetto, IDSede, IDValuta, IDStato) values (@p0, 100, 10000001, 1, 1001, 1)", "Banca Roma")
        Azienda.Sql(db, "insert into TabellaRiba (Id, Descrizione, Valore) values (2, @p0, 40), (4, @p1, 7)", "Pagamenti", "Distinte")
        For Each fattura In {"11", "12"}
            Azienda.Sql(db, "insert into FornitoriPreparaPagamentiManServer (IdScadenziario, Iddebito, idTransazione, IdFornitore, idprogettoRendiconto, IdSedeCompetenza, NumeroFattura, DataFattura, DataPresentazione, ImportoPagamento, ImportoRitenuta, ImportoPagamentoVal, ImportoRitenutaVal, IdValuta, IdValutaOr, TassoC, IDBanca, NumeroDistinta, NumeroPagamento, IdStato, NomeSocietà, Emetti, Manuale, Pagato, Presentata, IdContoRF) " &
                            "values (0, 0, 0, 5, 10000001, 1, @p0, @p1, @p2, 100, 0, 100, 0, 1001, 1001, 1, 100, 7, 0, @p3, @p4, 1, 1, 0, 0, 0)", fattura, New Date(2024, 5, 10), Date.Today, germania, "Werk GmbH")
        Next
        Dim f = Apri("PagamentiEmissione3")
        Dim banche = CType(Controllo(f, "DataGrid2"), DataGridView)
        banche.CurrentCell = banche.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("IDBanca").Value) = 100).Cells("CodiceSia")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(banche, "OnDoubleClick", EventArgs.Empty))
        Clic(f, "Button1")
        Dim emessi = Azienda.Sql(db, "select NumeroPagamento, Note from FornitoriEmettiPagamenti order by NumeroFattura")
        Assert.Equal(2, emessi.Rows.Count)
        Assert.Equal(emessi.Rows(0)(0), emessi.Rows(1)(0))
        Assert.Equal(1, Split(CStr(emessi.Rows(1)(1)), " del ").Length - 1)
        Assert.Equal(0, CInt(Azienda.Sql(db, "select count(*) from FornitoriPreparaPagamentiManServer where IDBanca = 100").Rows(0)(0)))
    End Sub

    ''' <summary>An ABI typed in the bank grid (DataGrid2) keeps its leading zero: 03069, not 3069
    ''' (all-digit text went through a Double and was written unquoted).</summary>
    <Fact>
    Public Sub LAbiDellaBancaTieneLoZero()
        Azienda.Sql(Ditta.Db, "insert into BancheSedi (nomeconto, IDConto, IDProgetto, IDSede, IDValuta, IDStato) values (@p0, 110, 10000001, 1, 1001, 1)", "Banca Nairobi")
        Azienda.Sql(Ditta.Db, "insert into FornitoriPreparaPagamentiManServer (IdFornitore, idprogettoRendiconto, IdSedeCompetenza, IDBanca, NumeroDistinta, MioAbi, Manuale) values (6, 10000001, 1, 110, 7, '01005', 1)")
        Dim f = Apri("PagamentiEmissione3")
        Dim banche = CType(Controllo(f, "DataGrid2"), DataGridView)
        Dim riga = banche.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("IDBanca").Value) = 110)
        banche.CurrentCell = riga.Cells("MioAbi")
        riga.Cells("MioAbi").Value = "03069"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(banche, "OnCellEndEdit", New DataGridViewCellEventArgs(banche.CurrentCell.ColumnIndex, riga.Index)))
        Assert.Equal("03069", CStr(Azienda.Sql(Ditta.Db, "select MioAbi from FornitoriPreparaPagamentiManServer where IDBanca = 110").Rows(0)(0)))
    End Sub
End Class
