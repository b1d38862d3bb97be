Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs on a new company made from Files\Azienda.sql (its settings rows, AziendaNuova), with the
''' offices, projects and accounts of Contabilita: the year-end closing, the extra ledger reached
''' from the extra-accounting report, the correction of a split, the closing of a balance-sheet
''' account.
''' </summary>
Public Class SchemaAziendaTests
    Inherits Contabilita
    Implements IClassFixture(Of AziendaNuova)

    Public Sub New(ditta As AziendaNuova)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Book-Keeping > closings (Command63), the year 2024 closed (Button15) and saved
    ''' (Button17) with the closing's accounts set in the new company's rows of TabellaContiUtili,
    ''' the others left unset: the rent (an economic account) is closed on 31/12/2024 and not opened
    ''' again on 1/1/2025, the bank is.</summary>
    <Fact>
    Public Sub LaChiusuraDellEsercizioNonRiapreIContiEconomici()
        Dim db = Ditta.Db
        For Each conto In {New Object() {301, "Apertura", 1, 5}, New Object() {302, "Chiusura economica", 2, 5}, New Object() {303, "Avanzo economico", 3, 1},
                           New Object() {304, "Avanzo patrimoniale", 4, 2}, New Object() {305, "Chiusura patrimoniale", 5, 5}, New Object() {400, "Affitti", 0, 1}}
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, 1)", conto(0), conto(1), "Z." & CStr(conto(0)), conto(3))
            If CInt(conto(2)) > 0 Then Azienda.Sql(db, "update TabellaContiUtili set IDConto = @p0, IDConto1 = 52 where ID = @p1", conto(0), conto(2))
        Next
        For Each riga In {New Object() {400, 300, 0}, New Object() {100, 0, 300}}
            Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza) values (900, 1, @p0, @p0, @p1, 52, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1)", New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Affitto")
        Next
        Clic(InvioFondi("15/03/2024"), "Command1")
        Azienda.ChiudiForm()
        Clic(Apri("Avvio_contabilita"), "Command63")
        Dim f = Azienda.Maschera("ChiusuraBilancio")
        Controllo(f, "DataInizioPeriodo").Text = "01/01/2024"
        Dim data = Controllo(f, "DataDefinitiva")
        data.Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Clic(f, "Button15")
        Clic(f, "Button17")
        Dim saldi = Function(dal As Date, al As Date) String.Join(" ", Azienda.Sql(db, "select idconto, sum(eurodepositi - europrelievi) from partitadoppia where datatransazione between @p0 and @p1 and idconto in (100, 400) group by idconto order by idconto", dal, al).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0")))
        Assert.Equal("100:0 400:0", saldi(New Date(2024, 1, 1), New Date(2024, 12, 31)))
        Assert.Equal("100:-1300", saldi(New Date(2025, 1, 1), New Date(2025, 1, 1)))
    End Sub

    ''' <summary>Budgets > Report Extra-Accounting (Gestione_BudgetReportAndSALExtra, as ComBudget11
    ''' opens it) > Bookkeeping (Command22): the movements' form lists the project's rows of the extra
    ''' ledger, not those of the books.</summary>
    <Fact>
    Public Sub LaContabilitaDelReportExtraElencaIlLibroExtra()
        Dim db = Ditta.Db
        Azienda.Sql(db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2, IdDateProroga = @p2 where ID = 10000002", "BudgetPozzi", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetPozzi")
        Const Riga = " (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 2, @p1, @p1, 110, 31, 10000002, 10000002, 1001, 50, 0, 50, 0, @p2, 2, 2)"
        Azienda.Sql(db, "insert into partitadoppia" & Riga, 950, New Date(2024, 4, 2), "Nei libri")
        Azienda.Sql(db, "insert into partitadoppiaextra" & Riga, 951, New Date(2024, 4, 3), "Nel libro extra")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        ' No contact picked in an earlier form of the session (the movements' form filters by it).
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 0.0
        Dim report = Apri("Gestione_BudgetReportAndSALExtra")
        Clic(report, "Command22")
        Dim f = Azienda.Maschera("MovimentiFiltri_PdExtra")
        Assert.True(Azienda.Visibile("MovimentiFiltri_PdExtra"))
        Azienda.ModaliChiuse(Sub() Azienda.Evento(f, "OnActivated", EventArgs.Empty))
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim righe = griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("NumeroTransazione").Value) > 0).Select(Function(r) CStr(r.Cells("Description").Value))
        Assert.Equal({"Nel libro extra"}, righe.ToArray())
        ' A click on the row's tick stores it (1 or -1, which the form reads as ticked) on that row of
        ' the extra ledger.
        Dim extra = griglia.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Description").Value) = "Nel libro extra")
        griglia.CurrentCell = extra.Cells("Spunta")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(griglia.CurrentCell.ColumnIndex, extra.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))))
        Assert.NotEqual(0, CInt(Azienda.Sql(db, "select isnull(Spunta, 0) from partitadoppiaextra where NumeroTransazione = 951").Rows(0)(0)))
    End Sub

    ''' <summary>The extra ledger's movements (MovimentiFiltri_PdExtra, as the extra-accounting report
    ''' opens it): a chart group picked in DataConti keeps that group's rows (Command2), and the
    ''' contacts reloaded with F9 show their names, here as in MovimentiFiltri_Pd and EsportaInExcel.
    ''' </summary>
    <Fact>
    Public Sub IlLibroExtraSiFiltraPerGruppoEDaNomeAiContatti()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, BudgetItem, Dettagli, number1) values (61, 'B.61', @p0, 'E', 'B.61', @p0, 1)", "Missioni")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (640, @p0, 'B.61.1', 'B.61.1', 10000001, 61, 4, 1)", "Viaggi")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, Badge) values (61, @p0, @p1)", "Hotel Sole", "H61")
        Const Riga = "insert into partitadoppiaextra (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (970, 1, @p0, @p0, @p1, @p2, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)"
        Azienda.Sql(db, Riga, New Date(2025, 5, 6), 100, 31, 0, 80, "Banca per missione")
        Azienda.Sql(db, Riga, New Date(2025, 5, 6), 640, 61, 80, 0, "Missione")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "partitadoppiaextra"
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 0.0
        Dim f = Apri("MovimentiFiltri_PdExtra")
        Controllo(f, "DataInizio").Text = "01/01/2025"
        Controllo(f, "DataFine").Text = "31/12/2025"
        Scegli(f, "DataConti", 61)
        Clic(f, "Command2")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Assert.Equal({"Missione"}, griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("NumeroTransazione").Value) = 970).Select(Function(r) CStr(r.Cells("Description").Value)))
        For Each maschera In {f, Apri("MovimentiFiltri_Pd"), Apri("EsportaInExcel")}
            Dim contatti = CType(Controllo(maschera, "DataContatti"), ComboBox)
            Azienda.ModaliChiuse(Sub() Azienda.Evento(contatti, "OnKeyUp", New KeyEventArgs(Keys.F9)))
            Assert.Contains("Hotel Sole H61", contatti.Items.Cast(Of Object).Select(Function(i) contatti.GetItemText(i)))
        Next
    End Sub

    ''' <summary>The correction (Correggi_Contabilità) of the second transaction of a split of 2025 (a
    ''' year the closing test leaves open) whose origin holds two rows of the split account: the
    ''' correction of a split over several rows (M_RipartisciCorMR) opens with its controls and shows
    ''' the origin's number.</summary>
    <Fact>
    Public Sub LaCorrezioneDiUnaRipartizioneSuPiuRigheApreLaSuaMaschera()
        Dim db = Ditta.Db
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 52, 10000001, @p3, 1001, @p4, @p5, @p4, @p5, @p6, 1, 1)"
        For Each r In {New Object() {960, 210, 10000001, 60, 0}, New Object() {960, 210, 10000001, 40, 0}, New Object() {960, 100, 10000001, 0, 100},
                       New Object() {961, 210, 10000001, 0, 100}, New Object() {961, 210, 10000002, 100, 0}}
            Azienda.Sql(db, Riga, r(0), New Date(2025, 6, 5), r(1), r(2), r(3), r(4), "Spesa ripartita")
        Next
        Azienda.Sql(db, "insert into PartitaDoppiaRipartizioni (NumeroTransazione, IdSede, NumeroTransazioneOrigine, IdSedeOrigine) values (961, 1, 960, 1)")
        ' The split's line double-clicked in a ledger view: the views' double-click sets the
        ' transaction and office and calls Correggi_Contabilità.
        Azienda.Campo("VariabiliComuni", "N_transizione") = 961.0
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.True(Azienda.Visibile("M_RipartisciCorMR"))
        Dim f = Azienda.Maschera("M_RipartisciCorMR")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(f, "OnActivated", EventArgs.Empty))
        Assert.Equal("960", Controllo(f, "Nrmov").Text)
    End Sub

    ''' <summary>Book-Keeping > closing of the balance-sheet accounts (Button17), Command1 clicked with
    ''' the description and the date typed but no account chosen: nothing is posted, and no error
    ''' stops the form.</summary>
    <Fact>
    Public Sub LaChiusuraPatrimonialeSenzaContoNonRegistra()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (350, @p0, 'Z.350', 'Z.350', 10000001, 52, 'D.07', 2, 1), (360, @p1, 'Z.360', 'Z.360', 10000001, 52, 'D.07', 1, 1)", "Transitorio patrimoniale", "Transitorio economico")
        Azienda.Sql(db, "update TabellaContiUtili set IDConto = 350, IDConto1 = 52 where ID = 16")
        Azienda.Sql(db, "update TabellaContiUtiliTransfersHq set IDConto = 360, IDConto1 = 52 where id = 10")
        Dim righe = Azienda.Sql(db, "select count(*) from partitadoppia").Rows(0)(0)
        Clic(Apri("Avvio_contabilita"), "Button17")
        Assert.True(Azienda.Visibile("ChiusuraPatrimoniali"))
        Dim f = Azienda.Maschera("ChiusuraPatrimoniali")
        Controllo(f, "Descrizione").Text = "Chiusura"
        Controllo(f, "DataReg").Text = "31/12/2024"
        Clic(f, "Command1")
        Assert.True(Azienda.Visibile("ChiusuraPatrimoniali"))
        Assert.Equal(righe, Azienda.Sql(db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub
End Class
