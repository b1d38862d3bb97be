Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the trial balances (Avvia_Bilanci): the headings of the project trial
''' balance and the subtotals of the expense detail in euro; and in the HQ payslip (BustePagaHQ): a
''' reference typed on a line, the employees' list of F9.
''' </summary>
Public Class SvisteAvviaBilanciEBustePagaHQTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A service of 500 for the Kenya project, paid from the bank on 10 April 2024, once
    ''' for the company of the class.</summary>
    Private Sub Manutenzione()
        If Azienda.Sql(Ditta.Db, "select IdConto from conti where IdConto = 400").Rows.Count > 0 Then Exit Sub
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (61, 'B.7', @p0, 'C', 1)", "Servizi")
        Azienda.Sql(Ditta.Db, "update gruppicoge set BudgetItem = IdGruppi, Dettagli = Gruppi")
        Azienda.Sql(Ditta.Db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p0, 1, 2 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = 1)", "Costi")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 61, 'B.7', 4, 1)", "Manutenzioni")
        For Each riga In {New Object() {100, 31, 0, 500}, New Object() {400, 61, 500, 0}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (970, 1, @p0, @p0, @p1, @p2, 10000002, 10000002, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)", New Date(2024, 4, 10), riga(0), riga(1), riga(2), riga(3), "Manutenzione")
        Next
    End Sub

    ''' <summary>Trial Balances > Button10 for the Kenya project: the period line stays above the
    ''' column titles, and the accounts follow the titles (the titles were written over the period
    ''' line).</summary>
    <Fact>
    Public Sub IlBilancioDelProgettoTieneIlPeriodoSopraITitoli()
        Manutenzione()
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000002)
        ' No currency chosen, so the period is the last heading line.
        Azienda.Campo("VariabiliComuni", "Id_Valuta") = 0
        Dim cartella = Salvando(Sub() Clic(f, "Button10"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Directory.GetFiles(cartella, "TBalance_*.xlsx").Single())
            Dim foglio = libro.Worksheet("BilancioMastriDettagliato")
            Assert.Equal({"Project Pozzi Kenya", "Between 01/01/2024 al 31/12/2024", "Quadro Bil.", "P & P"},
                         {foglio.Cell("A2").GetString(), foglio.Cell("A3").GetString(), foglio.Cell("A4").GetString(), foglio.Cell("A5").GetString()})
        End Using
    End Sub

    ''' <summary>Trial Balances > Button5 (the flows in euro) with the expense detail: the
    ''' subtotal of the List sheet totals the Credit column N, 500 for the bank's payment (the
    ''' subtotals took the columns J to M, the currency names among them).</summary>
    <Fact>
    Public Sub IlDettaglioOneriInEuroTotalizzaLAvere()
        Manutenzione()
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000002)
        Scegli(f, "DCValute", 1001)
        ' The job asks whether to use the field and whether to export the detail: Yes to both.
        Dim cartella As String = Nothing
        IdPagamentoNulloTests.Si(Sub() cartella = Salvando(Sub() Azienda.Evento(Controllo(f, "Button5"), "OnClick", EventArgs.Empty)))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Directory.GetFiles(cartella, "FinFlows*.xlsx").Single())
            Dim foglio = libro.Worksheet("List")
            Dim totale = foglio.Column(1).CellsUsed().Single(Function(c) c.GetString() = "Roma Total")
            Assert.Equal(500.0, totale.CellRight(13).GetDouble())
        End Using
    End Sub

    ''' <summary>BustePagaHQ: a reference typed on a line of the payslip as 007 is kept as typed
    ''' (it went through Decimal and was saved as 7).</summary>
    <Fact>
    Public Sub IlRiferimentoDellaRigaSiSalvaComeScritto()
        Dim f = Apri("BustePagaHQ")
        Dim tabella = "TempLggBusta" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql(Ditta.Db, "insert into " & tabella & " (Ordine, IdProg, IdTipoR, IDConto, IdValuta, Description) values (1, 1, 0, 100, 1001, @p0)", "Stipendio")
        Azienda.ModaliChiuse(Sub() f.GetType().GetMethod("BPNRidimensiona", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing))
        Dim g = CType(Controllo(f, "DGBustaPaga"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells("Ref_Nr")
        g.Rows(0).Cells("Ref_Nr").Value = "007"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(g.Columns("Ref_Nr").Index, 0)))
        Assert.Equal("007", CStr(Azienda.Sql(Ditta.Db, "select Ref_Nr from " & tabella).Rows(0)(0)))
    End Sub

    ''' <summary>BustePagaHQ: F9 in the employee combo loads the employees again, one added after the
    ''' form opened among them (the list was built and left unused).</summary>
    <Fact>
    Public Sub F9SulDipendenteCaricaLElencoDeiDipendenti()
        Dim f = Apri("BustePagaHQ")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (91, @p0, 'D91', 4)", "Luca Verdi")
        CType(Controllo(f, "CheckLoco"), CheckBox).Checked = False
        Dim dipendente = CType(Controllo(f, "BPNDipendente"), ComboBox)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(dipendente, "OnKeyUp", New KeyEventArgs(Keys.F9)))
        Assert.Contains("Luca Verdi D91", dipendente.Items.Cast(Of Object).Select(Function(i) dipendente.GetItemText(i)))
    End Sub
End Class
