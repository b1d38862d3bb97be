Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the issue of a payment batch (PagamentiEmissione2), on the company of
''' Contabilita with a supplier and the two accounts a manual payment names.
''' </summary>
Public Class SvisteEmissioneDistintaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from contatti where IdContatto = 56").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (56, @p0, 'F56', 2)", "Ferramenta Rossi")
        End If
    End Sub

    ''' <summary>A manual payment of 100 euro whose two accounts differ (IdContoF 200, IdContoD 210),
    ''' posted as the batch posts each row (LggRegistra on the row in rrcdPag), balances: the third
    ''' row credits 200 with 100, not 0.</summary>
    <Fact>
    Public Sub IlPagamentoManualeConDueContiEBilanciato()
        Azienda.Sql(Ditta.Db, "insert into PagamentiDistintaDefinitiva (NumeroDistinta, DataPresentazione, DataValuta, IdProgettoRendiconto, IdSedeCompetenza, PagInEuro, ImportoPagamento, ImportoRitenuta, ImportoPagamentoVal, IDBanca, IdContoF, IdContoD, IdFornitore, IdValuta, IdValutaB, IdValutaOr, Manuale, Emetti, Description) values (56, @p0, @p0, 10000001, 1, 1, 100, 0, 100, 100, 200, 210, 56, 1001, 1001, 1001, 1, 1, @p1)", New Date(2024, 7, 2), "Pagamento manuale")
        Dim f = Azienda.Maschera("PagamentiEmissione2")
        Controllo(f, "TextBox2").Text = "02/07/2024"
        Dim pag = Azienda.Campo("ModuliUniversali", "rrcdPag")
        CallByName(pag, "Open", CallType.Method, "select * from PagamentiDistintaDefinitiva where NumeroDistinta = 56", Azienda.Campo("ModuliUniversali", "cn"), 1, 2)
        Try
            Azienda.ModaliChiuse(Sub() f.GetType().GetMethod("LggRegistra", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing))
        Finally
            CallByName(pag, "Close", CallType.Method)
        End Try
        Assert.Equal("100:0-100 200:0-100 200:100-0 210:100-0", Movimenti(Ultima()))
    End Sub

    ''' <summary>A withholding of 20 typed in the foreign payments' grid (DataGrid4) of a batch is
    ''' saved as 20, not 0.20.</summary>
    <Fact>
    Public Sub LaRitenutaScrittaNellaGrigliaESalvataComeScritta()
        Azienda.Sql(Ditta.Db, "insert into PagamentiDistintaDefinitiva (NumeroDistinta, DataPresentazione, IdProgettoRendiconto, IdSedeCompetenza, PagInEuro, ImportoPagamento, ImportoRitenuta, ImportoPagamentoVal, IDBanca, IdContoRF, IdFornitore, IdValuta, IdValutaOr, Emetti) values (57, @p0, 10000001, 1, 1, 100, 0, 100, 100, 200, 56, 1001, 1001, 1)", New Date(2024, 7, 2))
        Azienda.Sql(Ditta.Db, "insert into FornitoriEmettiPagamenti (NumeroDistinta, IdFornitore, IDBanca, IdValuta, ImportoPagamento, Pagato, Presentata, Emetti) values (57, 56, 100, 1001, 100, 0, 0, 1)")
        Azienda.Campo("VariabiliComuni", "Id_Distinta") = 57.0
        Azienda.Campo("VariabiliComuni", "P_Sepa") = False
        Try
            Dim f = Azienda.Maschera("PagamentiEmissione2")
            Dim esegui = Sub(nome As String, argomenti As Object()) Azienda.ModaliChiuse(Sub() f.GetType().GetMethod(nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, argomenti))
            Azienda.ModaliChiuse(Sub() f.Show())
            esegui("RidimensionaEmissioneES", Nothing)
            Dim g = CType(Controllo(f, "DataGrid4"), DataGridView)
            g.CurrentCell = g.Rows(0).Cells("ImportoRitenuta")
            g.CurrentCell.Value = 20D
            Azienda.Campo("VariabiliComuni", "N_riga") = CDbl(g.Rows(0).Cells("IdAutonumber").Value)
            esegui("DataGrid4_CellEndEdit", New Object() {g, New DataGridViewCellEventArgs(g.CurrentCell.ColumnIndex, 0)})
            Assert.Equal("20.00", CDec(Azienda.Sql(Ditta.Db, "select ImportoRitenuta from PagamentiDistintaDefinitiva where NumeroDistinta = 57").Rows(0)(0)).ToString("0.00", Globalization.CultureInfo.InvariantCulture))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Distinta") = 0.0
            Azienda.Campo("VariabiliComuni", "N_riga") = 0.0
        End Try
    End Sub
End Class
