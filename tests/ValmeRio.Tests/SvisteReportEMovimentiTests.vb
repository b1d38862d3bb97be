Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs of ValmeRio that came out wrong on a slip of the program's own code: the budget
''' reports in currency, the contacts of a type, the extra ledger's transaction, the transfers'
''' ledger totals, the splits' balances.
''' </summary>
Public Class SvisteReportEMovimentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Const Riga = "insert into {0} (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p3, @p4, @p4, 1001, @p5, @p6, @p5, @p6, @p7, @p8, @p8)"

    ''' <summary>Budget reports (ReportProgetti, as the SAL form's Reports button opens it) on staff
    ''' costs in the books, paid from the local bank: 100 in March, 50 in September. The currency
    ''' expenses (Command37) give them by interim; with 25 more paid in November, the local
    ''' expenses in total (Command8) give the account its 175.</summary>
    <Fact>
    Public Sub IReportInValutaLeggonoLaContabilitaDelProgetto()
        Dim db = Ditta.Db
        Azienda.Sql(db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2, IdDateProroga = @p2 where ID = 10000001", "BudgetReport", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetReport")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IDTipoConto, IdMastro) values (300, @p0, '01.01.01.1', '01.01.01.1', 10000001, 1, 4)", "Staff")
        Azienda.Sql(db, "insert into BudgetReport (IDConto, ContoReport, Nomeconto, Budgetapproved, Budget_1_1) values (300, '01.01.01.1', @p0, 1000, 500)", "Staff")
        Azienda.Sql(db, "insert into datereport (id, KindOfReport, periodo, IdData) values (10000001, 'Report', 1, @p0), (10000001, 'Report', 2, @p1)", New Date(2024, 6, 30), New Date(2024, 12, 31))
        Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (33, 'C.IV.1.2', @p0, 'A', 3)", "Banche locali")
        ' Command8 reads the state of the project's office.
        Azienda.Sql(db, "update elencosedi set IdStato = 1")
        For Each r In {New Object() {701, New Date(2024, 3, 10), 300, 52, 100, 0}, New Object() {701, New Date(2024, 3, 10), 110, 33, 0, 100},
                       New Object() {702, New Date(2024, 9, 5), 300, 52, 50, 0}, New Object() {702, New Date(2024, 9, 5), 110, 33, 0, 50}}
            Azienda.Sql(db, String.Format(Riga, "partitadoppia"), r(0), r(1), r(2), r(3), 10000001, r(4), r(5), "Stipendi", 1)
        Next
        Clic(Apri("Avvio_1"), "Command3")
        Dim budget = Azienda.Maschera("Avvio_budget")
        Scegli(budget, "DcProg1", 10000001)
        Clic(budget, "ComBudget11")
        Clic(Azienda.Maschera("Gestione_BudgetReportAndSALExtra"), "Command27")
        Dim f = Azienda.Maschera("ReportProgetti")
        Scegli(f, "DCInterim", 2S)
        Clic(f, "Command37")
        Dim r1 = Azienda.Sql(db, "select BudgetRealizzato1, BudgetRealizzato2 from PreparaStampaSpeseTmp where idconto = 300").Rows(0)
        Assert.Equal("100 50", String.Join(" ", r1.ItemArray.Select(Function(x) CDec(x).ToString("0"))))
        ' A posting made since is in the next report.
        Azienda.Sql(db, String.Format(Riga, "partitadoppia"), 703, New Date(2024, 11, 4), 300, 52, 10000001, 25, 0, "Stipendi", 1)
        Azienda.Sql(db, String.Format(Riga, "partitadoppia"), 703, New Date(2024, 11, 4), 110, 33, 10000001, 0, 25, "Stipendi", 1)
        Clic(f, "Command8")
        Dim r2 = Azienda.Sql(db, "select IDConto, eurodepositi from PreparaStampaSommaLoco").Rows.Cast(Of DataRow)
        Assert.Equal({"300:175"}, r2.Select(Function(x) CInt(x(0)) & ":" & CDec(x(1)).ToString("0")))
    End Sub

    ''' <summary>Movements (MovimentiFiltri_Pd) and the extra ledger's movements: with a contact type
    ''' picked, F9 on the contact box lists the contacts of that type.</summary>
    <Fact>
    Public Sub F9ElencaIContattiDelTipoScelto()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) values (71, @p0), (72, @p1)", "Fornitori", "Dipendenti")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (71, @p0, 'F71', 71), (72, @p1, 'D72', 72)", "Ferramenta Rossi", "Mario Bianchi")
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 0.0
        For Each libro In {"Partitadoppia", "PartitaDoppiaExtra"}
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = libro
            Dim f = Apri(If(libro = "Partitadoppia", "MovimentiFiltri_Pd", "MovimentiFiltri_PdExtra"))
            Scegli(f, "DcTipo1", 71)
            Dim contatti = CType(Controllo(f, "DataContatti"), ComboBox)
            Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(contatti, "OnKeyUp", New KeyEventArgs(Keys.F9))))
            Assert.Equal({"Ferramenta Rossi F71"}, contatti.Items.Cast(Of Object).Select(Function(i) contatti.GetItemText(i)))
        Next
    End Sub

    ''' <summary>The extra ledger's movements (MovimentiFiltri_PdExtra): Command4 on a row opens its
    ''' transaction of the extra ledger in Sm_Conti, not the books' transaction of the same number,
    ''' and a tick clicked afterwards is stored on the extra ledger's row.</summary>
    <Fact>
    Public Sub LaTransazioneExtraSiApreESiSpuntaNelLibroExtra()
        Dim db = Ditta.Db
        Azienda.Sql(db, String.Format(Riga, "partitadoppia"), 980, New Date(2025, 7, 2), 100, 31, 10000001, 20, 0, "Nei libri", 1)
        Azienda.Sql(db, String.Format(Riga, "partitadoppiaextra"), 980, New Date(2025, 7, 2), 100, 31, 10000001, 30, 0, "Nel libro extra", 1)
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "PartitaDoppiaExtra"
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 0.0
        Dim f = Apri("MovimentiFiltri_PdExtra")
        Controllo(f, "DataInizio").Text = "01/07/2025"
        Controllo(f, "DataFine").Text = "31/07/2025"
        Clic(f, "Command2")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim extra = griglia.Rows.Cast(Of DataGridViewRow).Single(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Description").Value) = "Nel libro extra")
        griglia.CurrentCell = extra.Cells("Spunta")
        Clic(f, "Command4")
        Dim sm = CType(Controllo(Azienda.Maschera("Sm_Conti"), "DataGrid1"), DataGridView)
        Assert.Equal({"Nel libro extra"}, sm.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("Description").Value)))
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(griglia.CurrentCell.ColumnIndex, extra.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))))
        Assert.NotEqual(0, CInt(Azienda.Sql(db, "select isnull(Spunta, 0) from partitadoppiaextra where NumeroTransazione = 980").Rows(0)(0)))
    End Sub

    ''' <summary>The transfers' ledger (Movimenti_mastri_trasf, Command6) on two transfers of funds,
    ''' on rows 8 and 9 of MovimentiConti: the totals row sums both.</summary>
    <Fact>
    Public Sub IlMastroTrasferimentiTotalizzaTuttiIMovimenti()
        For Each r In {New Object() {200, 52, 0, 1000, 1}, New Object() {100, 31, 1000, 0, 1}, New Object() {200, 52, 0, 300, 2}, New Object() {110, 31, 300, 0, 2}}
            Azienda.Sql(Ditta.Db, String.Format(Riga, "partitadoppia"), 990, New Date(2024, 4, 12), r(0), r(1), 10000001, r(2), r(3), "Invio fondi", r(4))
        Next
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Dim f = Apri("Movimenti_mastri_trasf")
        Scegli(f, "DataCombo1", 10000001)
        Dim cartella = Salvando(Sub() Clic(f, "Command6"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "Movimenti_mastri_trasf.xlsx"))
            Dim foglio = libro.Worksheet("MovimentiConti")
            Assert.Equal({1300.0, 1000.0, 300.0}, {foglio.Cell("E12").GetDouble(), foglio.Cell("J12").GetDouble(), foglio.Cell("M12").GetDouble()})
        End Using
    End Sub

    ''' <summary>Split movements (Movimenti_Ripartizione2) of a split whose rows are 445,72 and 445,71:
    ''' the control view (as the form opens) and the summary view show the balance 0,01.</summary>
    <Fact>
    Public Sub ISaldiDelleRipartizioniSonoQuelliDelleRighe()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (450, @p0, 'B.450', 'B.450', 10000001, 52, 4, 1), (451, @p1, 'B.451', 'B.451', 10000002, 52, 4, 1)", "Affitto Roma", "Affitto Nairobi")
        For Each r In {New Object() {445, 450, 10000001, 891.43, 0}, New Object() {445, 100, 10000001, 0, 891.43},
                       New Object() {446, 451, 10000002, 445.72, 0}, New Object() {446, 450, 10000001, 0, 445.71}}
            Azienda.Sql(db, String.Format(Riga, "partitadoppia"), r(0), New Date(2024, 5, 20), r(1), 52, r(2), r(3), r(4), "Affitto ripartito", 1)
        Next
        Azienda.Sql(db, "insert into PartitaDoppiaRipartizioni (NumeroTransazione, IdSede, NumeroTransazioneOrigine, IdSedeOrigine) values (446, 1, 445, 1)")
        Dim f = Apri("Movimenti_Ripartizione2")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Controllo(f, "Numerotransazione").Text = "445"
        For Each vista In {"Check1", "Check2"}
            For Each c In {"Check1", "Check2", "Check3"}
                CType(Controllo(f, c), CheckBox).Checked = (c = vista)
            Next
            Clic(f, "Button1")
            Assert.Equal({"0,01", "0,01"}, {Controllo(f, "s_euro").Text, Controllo(f, "s_locale").Text})
        Next
    End Sub
End Class
