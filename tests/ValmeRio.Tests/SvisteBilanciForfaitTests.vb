Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs of ValmeRio that gave a wrong result on a slip in the program's own code: the trial
''' balance by donor and the forfait debit note.
''' </summary>
Public Class SvisteBilanciForfaitTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Trial Balances > Button7 (the donors' flows) for the donor of the Kenya project: its
    ''' debt to the donor at the end (DebitiDonorChiusura, column I) is the project's credit on the
    ''' donor account, in the workbook saved as FinFlows.</summary>
    <Fact>
    Public Sub IFlussiDelDonatoreHannoIlSuoDebitoDiChiusura()
        Azienda.Sql(Ditta.Db, "insert into finanziatore (idFinanziatore, Finanziatore) values (7, @p0)", "Unione Europea")
        Azienda.Sql(Ditta.Db, "update progetti set IdFinanziatore = 7 where ID = 10000002")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (260, @p0, 'D.07.35', 'D.07.35', 10000001, 52, 'D.07', 2, 1)", "Debiti verso donatori")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (35, 260, @p0)", "Debiti verso donatori")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareBLoco, AvereBLoco, Description, IdSedeCompetenza, IdSedeAmm) values (970, 1, @p0, @p0, 260, 52, 10000002, 10000002, 1001, 0, 700, 0, 700, 0, 700, @p1, 2, 2)", New Date(2024, 5, 10), "Contributo UE")
        Dim f = Apri("Avvia_Bilanci")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DataProgetto", 10000002)
        Scegli(f, "DCDonor", "Unione Europea")
        Dim messaggi As New List(Of String)
        Dim cartella = Salvando(Sub() messaggi = Clic(f, "Button7"))
        Assert.Empty(messaggi)
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Directory.GetFiles(cartella, "FinFlows*.xlsx").Single())
            Dim foglio = libro.Worksheet("ExpAudit")
            Assert.Equal({"Unione Europea", "Pozzi Kenya"}, {foglio.Cell("A5").GetString(), foglio.Cell("B5").GetString()})
            Assert.Equal(700.0, foglio.Cell("I5").GetDouble())
        End Using
    End Sub

    ''' <summary>Managing Forfait: after the summary (Command24), "Project selected" (Command2) for a
    ''' project with a 10% forfait account on 1000 spent stores a pending debit note of 100 on that
    ''' account, which stays in NoteDiDebito.</summary>
    <Fact>
    Public Sub LaNotaDiDebitoDelProgettoSceltoRestaMemorizzata()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart) values (10000003, @p0, 2, 0, 1001, @p1)", "Scuole Kenya", New Date(2024, 1, 1))
        For Each conto In {New Object() {320, "Materiale didattico"}, New Object() {330, "Spese generali"}, New Object() {340, "Recupero spese"}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000003, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07.9" & CStr(conto(0)))
        Next
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (20, 340, @p0)", "Recupero spese")
        Azienda.Sql(Ditta.Db, "insert into ContiForfait (IDconto, QuotaForfait, QuotaFissa) values (330, 10, 0)")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (980, 1, @p0, @p0, 320, 52, 10000003, 10000003, 1001, 1000, 0, 1000, 0, @p1, 2, 2)", New Date(2024, 3, 1), "Quaderni")
        Dim f = Apri("ElaboraForfait")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Clic(f, "Command24")
        Scegli(f, "DataCombo3", 10000003)
        Dim messaggi = Clic(f, "Command2")
        Assert.Empty(messaggi)
        Dim note = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi from notedidebito where IdNumeroTransazioneRegistrato = 0")
        Assert.Equal({"330:100"}, note.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0")))
    End Sub

    ''' <summary>Managing Forfait > issue the debit notes (NoteDebitoTutte, Command2) on a pending note,
    ''' the year having no note yet: the note gets number 1 and its two postings, the year's counter
    ''' stands at 1, and only the two questions (save? print?) are asked.</summary>
    <Fact>
    Public Sub LaPrimaNotaDiDebitoDellAnnoVieneEmessa()
        For Each conto In {New Object() {350, "Spese generali", 10000002}, New Object() {360, "Recupero spese", 10000001}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07.8" & CStr(conto(0)), conto(2))
        Next
        Azienda.Sql(Ditta.Db, "insert into NoteDiDebito (IDNota, IDConto, IDContoCp, DataTransazione, EuroDepositi, Descrizione, Seleziona, IdNumeroTransazioneRegistrato, idValuta, idgruppo, idgruppoCp, idProgetto, idProgettoCp) values (0, 350, 360, @p0, 80, @p1, 1, 0, 1001, 52, 52, 10000002, 10000001)", New Date(2025, 6, 30), "Addebito a progetto quote forfettarie")
        ' The year's counter as ControllaDataNotaDebito makes it: no note issued yet, no date.
        Azienda.Sql(Ditta.Db, "insert into contatoreND (Anno, Contatore, Descrizione) values (2025, 0, @p0)", "Note di Debito")
        Dim f = Apri("NoteDebitoTutte")
        Controllo(f, "DataInizio").Text = "01/01/2025"
        Controllo(f, "DataFine").Text = "30/06/2025"
        Dim emissione = Controllo(f, "DataEmissione")
        emissione.Text = "15/07/2025"
        Azienda.Evento(emissione, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Dim messaggi = Clic(f, "Command2")
        Assert.Equal(CStr(Azienda.Chiama("ModuleTraduzioni", "S_Salvo")), messaggi.First())
        Assert.Equal(2, messaggi.Count)
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select IDNota from NoteDiDebito where IDConto = 350").Rows(0)(0)))
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select Contatore from contatoreND where Anno = 2025").Rows(0)(0)))
        Assert.Equal("350:80-0 360:0-80", Movimenti(Azienda.Sql(Ditta.Db, "select numerotransazione from partitadoppia where idconto = 350").Rows(0)(0)))
    End Sub

    ''' <summary>Utilities > project's accounting to Excel (PreparaFilesExcel, CmdExp): the BudgetItems
    ''' sheet lists the project's budget lines with their revised budget and what was spent.</summary>
    <Fact>
    Public Sub LaContabilitaDelProgettoInExcelHaBudgetESpeso()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0 where ID = 10000002", "Kenya")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto, FirstBudget, Revisions) values (370, @p0, 'L01.7', 'L01.7', 10000002, 52, 'D.07', 4, 1, 500, 100)", "Pompe")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto, Description, IdSedeCompetenza, IdSedeAmm) values (990, 1, @p0, @p0, 370, 52, 10000002, 10000002, 1001, 120, 0, 120, 0, @p1, 2, 2)", New Date(2024, 2, 5), "Pompa")
        Dim f = Apri("PreparaFilesExcel")
        Scegli(f, "DcProgetto", 10000002)
        Controllo(f, "TxtTesto").Text = "ContabilitaKenya"
        Dim cartella = Salvando(Sub() Clic(f, "CmdExp"))
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "ContabilitaKenya.xlsx"))
            Dim pompe = libro.Worksheet("BudgetItems").Column(1).CellsUsed().Single(Function(c) c.GetString() = "L01.7")
            Assert.Equal({"Pompe", "600", "120"}, {pompe.CellRight(1).GetString(), pompe.CellRight(2).GetString(), pompe.CellRight(3).GetString()})
        End Using
    End Sub

    ''' <summary>Budgets > SAL report (ComBudget11), F6 on the local spending (SpesoLoco): the
    ''' movements form MovimentiSAL lists the project's local spending by budget line, asking only
    ''' whether to compute the balance.</summary>
    <Fact>
    Public Sub IlDettaglioDelloSpesoLocoDelSalElencaLeSpese()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, Description, IdDateStart) values (10000004, @p0, 2, 0, 1001, @p1, @p2)", "Orti Kenya", "Orti", New Date(2024, 1, 1))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "Orti")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (380, @p0, 'L02.1', 'L02.1', 10000004, 52, 'D.07', 4, 1)", "Sementi")
        For Each tabella In {"partitadoppia", "partitadoppiaextra"}
            Azienda.Sql(Ditta.Db, "insert into " & tabella & " (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdProgettoAdmin, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto, Description, IdSedeCompetenza, IdSedeAmm) values (995, 1, @p0, @p0, 380, 52, 10000004, 10000004, 10000004, 1001, 150, 0, 150, 0, 150, 0, @p1, 2, 2)", New Date(2024, 2, 5), "Sementi")
        Next
        Dim menu = Apri("avvio_budget")
        Scegli(menu, "DcProg1", 10000004)
        Clic(menu, "ComBudget11")
        Dim sal = Azienda.Maschera("Gestione_BudgetReportAndSALExtra")
        Controllo(sal, "DataInizio").Text = "01/01/2024"
        Controllo(sal, "DataFine").Text = "31/12/2024"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(sal, "SpesoLoco"), "OnKeyUp", New KeyEventArgs(Keys.F6)))
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_AskBalances"))}, messaggi)
        Dim righe = CType(Controllo(Azienda.Maschera("MovimentiSAL"), "DataGrid2"), DataGridView).Rows.Cast(Of DataGridViewRow)
        Assert.Equal({"Orti Kenya;L02.1;Sementi;150"}, righe.Select(Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) String.Format("{0:0.##}", c.Value)))))
    End Sub

    ''' <summary>Currencies > fixed rates from a workbook (Avvio_Cambi, Button4): a row naming a
    ''' project the company hasn't is left out, the Kenya project's rate is stored.</summary>
    <Fact>
    Public Sub ICambiFissiDelFoglioSalvanoIProgettiNoti()
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "c")).FullName
        Dim foglio = IO.Path.Combine(cartella, "CambiFissi.xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim s = libro.AddWorksheet("Cambi")
            s.Cell("A1").Value = "Progetto"
            For Each riga In {New Object() {2, "Pozzi Kenya", 130}, New Object() {3, "Zanzibar", 140}}
                s.Cell(CInt(riga(0)), 1).Value = CStr(riga(1))
                s.Cell(CInt(riga(0)), 2).Value = "Euro"
                s.Cell(CInt(riga(0)), 3).Value = "KES"
                s.Cell(CInt(riga(0)), 5).Value = New Date(2024, 1, 1)
                s.Cell(CInt(riga(0)), 6).Value = New Date(2024, 12, 31)
                s.Cell(CInt(riga(0)), 7).Value = CInt(riga(2))
            Next
            libro.SaveAs(foglio)
        End Using
        Dim f = Apri("Avvio_Cambi")
        CType(f.GetType().GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).FileName = foglio
        Salvando(Sub() Clic(f, "Button4"))
        Dim t = Azienda.Sql(Ditta.Db, "select IdProgetto, IdValuta, IdValutaReport, Tasso from CambiFissi")
        Assert.Equal({"10000002:1002:1001:130"}, t.Rows.Cast(Of DataRow).Select(Function(r) String.Format("{0}:{1}:{2}:{3:0}", r.ItemArray)))
    End Sub

    ''' <summary>Funds sent (TransfersInviaPR) in KES in a month that no InforEuro period covers: the
    ''' net in euro the form suggests comes from the latest rate before it (130), not rate 1.</summary>
    <Fact>
    Public Sub IlNettoInEuroPrendeIlCambioPrecedenteSeIlMeseNonHaPeriodo()
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 130)", New Date(2024, 1, 1), New Date(2024, 2, 29))
        Dim f = Apri("TransfersInviaPR")
        Controllo(f, "IdDataBilancio").Text = "15/09/2024"
        Scegli(f, "DataCombo3", 1002)
        Controllo(f, "grossbirr").Text = "13000"
        Dim netto = Controllo(f, "NetTransferred")
        netto.Text = ""
        Azienda.Evento(netto, "OnEnter", EventArgs.Empty)
        Assert.Equal(100D, CDec(netto.Text))
    End Sub

    ''' <summary>Budgets > delete a budget line (Cancellazione_conti, Command1) of a project with no
    ''' main project: the unused account goes from conti and from the project's budget table.</summary>
    <Fact>
    Public Sub LaRigaDiBudgetCancellataLasciaLaTabellaDelBudget()
        Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, Description) values (10000005, @p0, 2, 0, 1001, @p1)", "Strade Kenya", "Strade")
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "Strade")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (390, @p0, 'L03.1', 'L03.1', 10000005, 52, 'D.07', 4, 1)", "Asfalto")
        Azienda.Sql(Ditta.Db, "insert into Strade (IDConto, Nomeconto, ContoReport) values (390, @p0, 'L03.1')", "Asfalto")
        Dim f = Apri("Cancellazione_conti")
        Scegli(f, "DCProgetto", 10000005)
        Scegli(f, "DCBItem", 390)
        CambiTests.ConfermaSi(f)
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from conti where IdConto = 390").Rows(0)(0)))
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from Strade").Rows(0)(0)))
    End Sub

    ''' <summary>Budgets > covers (ComBudget9, StampaCovers Command1) of the Nairobi office "from 2"
    ''' with no end: the print's view StampaRegistrazione holds transactions 2 and 3, not 1.</summary>
    <Fact>
    Public Sub LeCopertineDalNumeroDueNonStampanoLaPrima()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (396, @p0, 'B.7.2', 'B.7.2', 10000001, 52, 'B.7', 4, 1)", "Cancelleria")
        For numero = 1 To 3
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 2, @p1, @p1, 396, 52, 10000001, 10000001, 1001, 50, 0, 50, 0, @p2, 2, 2)", numero, New Date(2024, 4, numero), "Spesa " & numero)
        Next
        Apri("Avvio_1")
        Clic(Apri("avvio_budget"), "ComBudget9")
        Dim f = Azienda.Maschera("StampaCovers")
        Scegli(f, "DataCombo1", 2)
        Controllo(f, "Text2").Text = ""
        Dim dal = Controllo(f, "Text1")
        dal.Text = "2"
        Azienda.Evento(dal, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Clic(f, "Command1")
        Dim numeri = Azienda.Sql(Ditta.Db, "select distinct NumeroTransazione from StampaRegistrazione order by NumeroTransazione")
        Assert.Equal({2, 3}, numeri.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>Budgets > AICS import: closing the import form (ImportAics, Command4) drops this
    ''' computer's staging table tempAics, which the menu's Button22 made, and closes the form.</summary>
    <Fact>
    Public Sub ChiudendoLImportAicsSiToglieLaSuaTabella()
        Dim tabella = "tempAics" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql(Ditta.Db, "create table [" & tabella & "] (Category nvarchar(30) NULL, BItem nvarchar(50) NULL, NomeConto nvarchar(255) NULL, IdConto int NOT NULL default 0)")
        Dim f = Apri("ImportAics")
        Clic(f, "Command4")
        Assert.False(Azienda.Visibile("ImportAics"))
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from sysobjects where name = @p0", tabella).Rows(0)(0)))
    End Sub
End Class
