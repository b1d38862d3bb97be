Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the payments register (ScadenziariRegistrazionePagamenti), opened as the
''' Scadenziario menu opens it: the accounts a payment can be made from, and the journal entries
''' that the posting (Command1) writes for the selected instalments.
''' </summary>
Public Class SvisteRegistrazionePagamentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>An account of group B.IV with mastro 2 is in the list of paying accounts beside the
    ''' banks (the list compared IdGruppi with = to the pattern 'B.IV%', which matches nothing).</summary>
    <Fact>
    Public Sub IContiDelGruppoBIVSonoTraQuelliDiPagamento()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (6010, @p0, 'B.IV.1.1', 'B.IV.1.1', 10000001, 52, 'B.IV.1', 2, 1)", "Fondo progetti")
        Dim f = Apri("ScadenziariRegistrazionePagamenti")
        Dim conti = CType(Controllo(f, "DCBItem"), ComboBox)
        Dim nomi = conti.Items.Cast(Of Object).Select(Function(i) conti.GetItemText(i)).ToList()
        Assert.Contains("Banca Roma", nomi)
        Assert.Contains("Fondo progetti", nomi)
    End Sub

    ''' <summary>Two instalments of one supplier's invoice on the Nairobi project (office 2), booked
    ''' under the office Roma, paid together from Roma's bank: one journal entry for both (each row
    ''' compared the project's office with its own and opened an entry of its own).</summary>
    <Fact>
    Public Sub DueRateDelloStessoProgettoFannoUnaSolaRegistrazione()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (6001, @p0, 1)", "Fornitore Sessanta")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdContatto, IdSedeCompetenza, IdSedeAmm) values (6001, 1, @p0, @p0, 200, 52, 10000001, 10000002, 1001, 0, 300, 0, 300, @p1, 6001, 1, 1)", New Date(2024, 2, 1), "Fattura 60")
        Dim transazione = Azienda.Sql(Ditta.Db, "select IDTransazione from partitadoppia where NumeroTransazione = 6001").Rows(0)(0)
        Azienda.Sql(Ditta.Db, "insert into FornitoriDebiti (IDFornitore, Descrizione, numerofattura, DataEmissione, idTransazione, ImportoDebito) values (6001, @p0, '60', @p1, @p2, 300)", "Fattura 60", New Date(2024, 2, 1), transazione)
        Dim debito = Azienda.Sql(Ditta.Db, "select max(IdDebito) from FornitoriDebiti").Rows(0)(0)
        ' The counter of entries starts past the numbers used here, as the program keeps it.
        If Azienda.Sql(Ditta.Db, "select * from contatorepd").Rows.Count = 0 Then Azienda.Sql(Ditta.Db, "insert into contatorepd (Contatore, iddate) values (0, @p0)", New Date(2023, 12, 31))
        Azienda.Sql(Ditta.Db, "update contatorepd set Contatore = (select max(NumeroTransazione) from partitadoppia where IdSede = 1)")
        Dim f = Apri("ScadenziariRegistrazionePagamenti")
        For Each importo In {100, 200}
            Azienda.Sql(Ditta.Db, "insert into FornitoriPagamenti (IdDebito, IdFornitore, IdValuta, idTransazione, idprogettoRendiconto, Seleziona, ImportoPagamento, ImportoPagamentoVal, TassoC, DataPagamento) values (@p0, 6001, 1001, @p1, 10000002, 1, @p2, @p2, 1, @p3)", debito, transazione, importo, New Date(2024, 3, 1))
        Next
        Controllo(f, "Iddata").Text = "15/03/2024"
        Controllo(f, "Data_report").Text = "15/03/2024"
        Scegli(f, "DCBItem", 100)
        Clic(f, "Command1")
        Dim pagamento = Azienda.Sql(Ditta.Db, "select EuroDepositi from partitadoppia where IdContatto = 6001 and EuroDepositi > 0")
        Assert.Equal({300D}, pagamento.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
    End Sub

    ''' <summary>Export to Excel (Command8) with no instalment listed opens no workbook and shows
    ''' no error (the empty grid gave no clipboard content, setting it raised, and Excel stayed open
    ''' on an empty sheet).</summary>
    <Fact>
    Public Sub LEsportazioneSenzaRateNonApreExcel()
        Dim f = Apri("ScadenziariRegistrazionePagamenti")
        Assert.Equal(0, CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Count)
        Azienda.Campo("GestisciExcel", "MyXl") = Nothing
        Assert.Empty(Clic(f, "Command8"))
        Assert.Null(Azienda.Campo("GestisciExcel", "MyXl"))
    End Sub
End Class
