Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A company made on the stand-in for the closing and transfer forms of ValmeRio: head office Roma
''' and branch Nairobi, the NGO project 10000001 (books closed on 31/12/2023) and a project of the
''' branch, a bank account and the accounts that the Sitgen tables name. Each test opens its form as
''' the menu or hub does (TreatForms.LoadForm or the menu's button) and runs its main button.
''' </summary>
Public MustInherit Class Contabilita
    Implements IDisposable

    Protected ReadOnly Ditta As Azienda
    Private Shared ReadOnly Preparate As New HashSet(Of String)

    Protected Sub New(ditta As Azienda)
        Me.Ditta = ditta
        If Preparate.Add(ditta.Db) Then
            Dim db = ditta.Db
            Azienda.Sql(db, "insert into elencosedi (Città) values (@p0)", "Roma")
            Azienda.Sql(db, "insert into elencosedi (Città) values (@p0)", "Nairobi")
            Azienda.Sql(db, "insert into valute (Id, Descrizione) values (1001, @p0)", "Euro")
            Azienda.Sql(db, "insert into valute (Id, Descrizione) values (1002, @p0)", "KES")
            Azienda.Sql(db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDataBilancio) values (10000001, @p0, 1, 0, 1001, @p1)", "ONG", New Date(2023, 12, 31))
            Azienda.Sql(db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) values (10000002, @p0, 2, 0, 1001)", "Pozzi Kenya")
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (31, 'C.IV.1', @p0, 'A', 3)", "Banche")
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category) values (52, 'D.07', @p0, 'P')", "Trasferimenti")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (100, @p0, 'C.IV.1.1', 'C.IV.1.1', 10000001, 31, 'C.IV.1', 3, 1)", "Banca Roma")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (110, @p0, 'C.IV.1.2', 'C.IV.1.2', 10000001, 31, 'C.IV.1.2', 3, 1)", "Banca Nairobi")
            ' The Sitgen accounts of the transfers: funds sent (1), transfers (2), loans to projects (7),
            ' transfers from the field (28), funds sent between branches (32), income from donors (21).
            For Each conto In {New Object() {210, "Fondi inviati", 1}, New Object() {200, "Trasferimenti", 2}, New Object() {220, "Prestiti a progetti", 7},
                               New Object() {230, "Trasferimenti da campo", 28}, New Object() {240, "Invii tra sedi", 32}, New Object() {250, "Introiti da donatori", 21}}
                Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07." & CStr(conto(2)))
                Azienda.Sql(db, "delete from TabellaContiUtiliTransfersHq where id = @p0", conto(2))
                Azienda.Sql(db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (@p0, @p1, @p2)", conto(2), conto(0), conto(1))
            Next
            ' The views the login makes (About runs CreaTutte).
            ApriAzienda()
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        End If
        ApriAzienda()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
        ' The tests run the program's jobs one after another in one process, as no user does: the
        ' connections that its jobs leave open go back to the pool only once they are collected,
        ' and without a collection a long run waits on a full pool.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>The company open for this computer, as Apri_Sede opens it, and the user's rights and
    ''' closing dates as the login and the menu Avvio_contabilita set them.</summary>
    Protected Sub ApriAzienda()
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", Ditta.Id))
        Azienda.Chiama("Identificasede", "IdSedeGlobal")
        For Each diritto In {"AB_Inserisci", "AB_Cancella", "AB_Bilancio", "AB_DataBilancio", "Amministratore"}
            Azienda.Campo("AbilitazioneUtente", diritto) = True
        Next
        For Each corrente In {"N_transizione", "Sede_Passaggio", "Id_Transferhq"}
            Azienda.Campo("VariabiliComuni", corrente) = 0
        Next
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataBilancio") = Azienda.Chiama("Funzioni_datadefinitiva", "F_DataBilancio")
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataChiusuraEsercizio") = Azienda.Chiama("Funzioni_datadefinitiva", "F_DataChiusuraEsercizio")
    End Sub

    Protected Shared Function Controllo(f As Form, nome As String) As Control
        Return f.Controls.Find(nome, True)(0)
    End Function

    ''' <summary>Picks the list entry whose value is given, as a user's choice in the combo does.</summary>
    Protected Shared Sub Scegli(f As Form, combo As String, valore As Object)
        Dim c = CType(Controllo(f, combo), ComboBox)
        c.SelectedValue = valore
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Clicks a button as the user does, first bringing forward the tab pages it is on.</summary>
    Protected Shared Function Clic(f As Form, bottone As String) As List(Of String)
        Dim b = Controllo(f, bottone)
        Dim c = b.Parent
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
        Return Azienda.ModaliChiuse(Sub() CType(b, Button).PerformClick())
    End Function

    ''' <summary>Runs a job whose workbook the Save dialog writes, pressed as the user presses it, in
    ''' a folder of the test's own; returns that folder.</summary>
    Protected Function Salvando(lavoro As Action) As String
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "x")).FullName
        CType(Azienda.Campo("GestisciExcel", "CommonDialog1"), FileDialog).InitialDirectory = cartella
        Dim salva As New Timer With {.Interval = 1000}
        AddHandler salva.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then d.AcceptButton.PerformClick()
                                   Next
                               End Sub
        salva.Start()
        Try
            lavoro()
        Finally
            salva.Dispose()
        End Try
        Return cartella
    End Function

    ''' <summary>Opens a form as its hub does and returns it.</summary>
    Protected Shared Function Apri(nome As String) As Form
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", nome, True))
        Return Azienda.Maschera(nome)
    End Function

    ''' <summary>The lines of a transaction as "account:euro in-euro out", by account.</summary>
    ''' <summary>The transit accounts that the closings need to open: row 16 of TabellaContiUtili
    ''' (7450) and row 10 of TabellaContiUtiliTransfersHq (7460).</summary>
    Protected Sub ContiTransitori()
        If Azienda.Sql(Ditta.Db, "select IdConto from conti where IdConto = 7460").Rows.Count > 0 Then Return
        For Each conto In {New Object() {7450, "Transitorio patrimoniale", "Z.7450", 2}, New Object() {7460, "Transitorio economico", "Z.7460", 1}}
            Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', @p3, 1)", conto(0), conto(1), conto(2), conto(3))
        Next
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtili where id = 16")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (id, IDConto, Description) values (16, 7450, @p0)", "Transitorio")
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 10")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 7460, @p0)", "Transitorio")
    End Sub

    Protected Function Ultima() As Integer
        Return CInt(Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia").Rows(0)(0))
    End Function

    Protected Function Movimenti(numero As Object) As String
        Dim t = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi, europrelievi from partitadoppia where numerotransazione = @p0 order by idconto, eurodepositi", numero)
        Return String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0") & "-" & CDec(r(2)).ToString("0")))
    End Function

    ''' <summary>Fills a transfer form (TransfersInviaPR unless named) as a user sending funds from Roma's bank to the Nairobi
    ''' project does; the dates are given.</summary>
    Protected Shared Function InvioFondi(data As String, Optional maschera As String = "TransfersInviaPR") As Form
        Dim f = Apri(maschera)
        Controllo(f, "IdDataBilancio").Text = data
        Controllo(f, "Iddate").Text = data
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSedeAmm", 2)
        Scegli(f, "DataCombo3", 1001)
        Scegli(f, "DCBanca1", 100)
        Controllo(f, "Description").Text = "Fondi per Nairobi"
        Controllo(f, "NetTransferred").Text = "1000"
        Controllo(f, "grossbirr").Text = "1000"
        Controllo(f, "received").Text = "1000"
        Controllo(f, "ExchangeRate").Text = "1"
        Controllo(f, "Bankcharges").Text = ""
        Return f
    End Function
End Class

''' <summary>The transfer forms: funds sent, brought back, lent, and corrected.</summary>
Public Class TrasferimentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub InvioFondiAllaSedeRegistraBancaEConto()
        Dim f = InvioFondi("15/03/2024")
        ' The chosen project shows by its name, as a user sees the choice.
        Assert.Equal("Pozzi Kenya", Controllo(f, "DcProgetto").Text)
        Dim messaggi = Clic(f, "Command1")
        Dim numero = Ultima()
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr")) & numero, messaggi)
        ' Head office: bank to loans to projects; project: funds sent to transfers, all in euro.
        Assert.Equal("100:0-1000 200:1000-0 210:0-1000 220:1000-0", Movimenti(numero))
        Dim t = Azienda.Sql(Ditta.Db, "select idprogetto, IDContoBanca, NetTransferred, idsede from Transfershq where numerotransazione = @p0", numero)
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal(10000002, CInt(t.Rows(0)("idprogetto")))
        Assert.Equal(2, CInt(t.Rows(0)("idsede")))
    End Sub

    <Fact>
    Public Sub UnaDataNelPeriodoChiusoNonRegistraIlTrasferimento()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = InvioFondi("15/06/2023")
        Dim messaggi = Clic(f, "Command1")
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
    End Sub

    <Fact>
    Public Sub RientroFondiInSedeRegistraIlTrasferimento()
        Dim f = InvioFondi("16/03/2024", "TransferhqToHq")
        Dim messaggi = Clic(f, "Command1")
        Dim numero = Ultima()
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr")) & numero, messaggi)
        ' The branch's bank to the transfers from the field (Sitgen 28); funds sent to transfers.
        Assert.Equal("100:0-1000 200:1000-0 210:0-1000 230:1000-0", Movimenti(numero))
    End Sub

    <Fact>
    Public Sub PrestitoTraSediRegistraIlTrasferimento()
        Dim f = InvioFondi("17/03/2024", "TransfersLoanHq")
        Dim messaggi = Clic(f, "Command1")
        Dim numero = Ultima()
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr")) & numero, messaggi)
        ' The bank to the funds sent between branches (Sitgen 32); funds sent to transfers.
        Assert.Equal("100:0-1000 200:1000-0 210:0-1000 240:1000-0", Movimenti(numero))
    End Sub

    <Fact>
    Public Sub IncassoDaDonatoreInSedeRegistraBancaEIntroito()
        Dim f = Apri("TransferhqLocoIncassoDonor")
        Controllo(f, "Iddate").Text = "19/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "DCBanca1", 110)
        Scegli(f, "DataCombo3", 1001)
        Controllo(f, "NetTransferred").Text = "500"
        Controllo(f, "grossbirr").Text = "500"
        Controllo(f, "ExchangeRate").Text = "1"
        Controllo(f, "Description").Text = "Donazione"
        Dim messaggi = Clic(f, "Command1")
        ' The receipt (bank to donors' income) and its transfer from the NGO to the project.
        Dim numero = Ultima()
        Assert.Equal("110:500-0 250:0-500", Movimenti(numero - 1))
        Assert.Equal("200:0-500 210:500-0", Movimenti(numero))
        Assert.Equal(2, messaggi.Count)
    End Sub

    <Fact>
    Public Sub UnAcquistoDiValutaSiCorreggeDallaSuaMascheraDiCorrezione()
        ' Euro from Roma's bank buy shillings on Nairobi's bank (the form TransfersAcquistoValuta).
        Dim acquisto = Apri("TransfersAcquistoValuta")
        Controllo(acquisto, "Iddate").Text = "20/03/2024"
        Scegli(acquisto, "DcProgetto", 10000001)
        Scegli(acquisto, "DCBanca1", 100)
        Scegli(acquisto, "DcBanca2", 110)
        Scegli(acquisto, "DataCombo2", 1002)
        For Each campo In {New String() {"grossbirr", "13000"}, New String() {"AmountInEuro", "100"}, New String() {"NettoCambiato", "100"}}
            Controllo(acquisto, campo(0)).Text = campo(1)
        Next
        Dim messaggi = Clic(acquisto, "Command1")
        Azienda.ChiudiForm()
        Dim numero = Ultima()
        Assert.Equal("110:100-0 200:0-100", Movimenti(numero))
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità")))
        Assert.True(Azienda.Visibile("TransfersAcquistoValutaCorr"), String.Join("|", messaggi))
        Dim f = Azienda.Maschera("TransfersAcquistoValutaCorr")
        For Each campo In {"AmountInEuro", "NettoCambiato"}
            Controllo(f, campo).Text = "120"
        Next
        ' Confirming the receiving bank enables the save.
        Azienda.Evento(Controllo(f, "DcBanca2"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Clic(f, "Command1")
        ' Both halves of the purchase now carry the corrected euro amount; the form closes.
        Assert.Equal("100:0-120 210:120-0", Movimenti(numero - 1))
        Assert.Equal("110:120-0 200:0-120", Movimenti(numero))
        Assert.False(Azienda.Visibile("TransfersAcquistoValutaCorr"))
    End Sub

    <Fact>
    Public Sub UnInvioFondiSiCorreggeDallaSuaMaschera()
        Clic(InvioFondi("18/03/2024"), "Command1")
        Dim numero = Ultima()
        Azienda.ChiudiForm()
        ' A ledger row chosen for correction, as the ledger views hand it on.
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.True(Azienda.Visibile("TransfersInviaPR"), String.Join("|", messaggi))
        Dim f = Azienda.Maschera("TransfersInviaPR")
        Assert.Equal("1000", Val(Controllo(f, "NetTransferred").Text.Replace(".", "").Replace(",", ".")).ToString())
        For Each importo In {"NetTransferred", "grossbirr", "received"}
            Controllo(f, importo).Text = "800"
        Next
        Dim esito = Clic(f, "Command1")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr")) & numero, esito)
        Assert.Equal("100:0-800 200:800-0 210:0-800 220:800-0", Movimenti(numero))
        Assert.False(Azienda.Visibile("TransfersInviaPR"))
    End Sub
End Class

''' <summary>The closings of the accounting period, opened from the book-keeping menu.</summary>
Public Class ChiusureTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Avvio_contabilita as the main menu opens it, and the answers to its message boxes.</summary>
    Private Shared Function Menu(bottone As String) As List(Of String)
        Dim m = Apri("Avvio_contabilita")
        Return Clic(m, bottone)
    End Function

    <Fact>
    Public Sub LaChiusuraAutomaticaDeiDebitoriVuoleIlContoTransitorio()
        Dim messaggi = Menu("Button18")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WarnTransitorioEco")), messaggi)
        Assert.False(Azienda.Visibile("ChiusuraDebitoriCAuto"))
    End Sub

    <Fact>
    Public Sub LaChiusuraDellEsercizioVuoleIlDirittoDiBilancio()
        Azienda.Campo("AbilitazioneUtente", "AB_Bilancio") = False
        Dim messaggi = Menu("Command63")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato")), messaggi)
        Assert.False(Azienda.Visibile("ChiusuraBilancio"))
    End Sub

    <Fact>
    Public Sub LaChiusuraDellEsercizioRegistraChiusureEApertureEChiudeIlPeriodo()
        Dim db = Ditta.Db
        ' The accounts of the closing in the Sitgen table: opening (1), economic closing (2), result
        ' of the year (3, 4), balance-sheet closing (5); an expense paid by the bank in 2024.
        For Each conto In {New Object() {301, "Apertura", 1, 5}, New Object() {302, "Chiusura economica", 2, 5}, New Object() {303, "Avanzo economico", 3, 1},
                           New Object() {304, "Avanzo patrimoniale", 4, 2}, New Object() {305, "Chiusura patrimoniale", 5, 5}, New Object() {400, "Affitti", 0, 1}, New Object() {410, "Immobili", 0, 1}}
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, 1)", conto(0), conto(1), "Z." & CStr(conto(0)), conto(3))
            If CInt(conto(2)) > 0 Then Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) values (@p0, @p1, @p2)", conto(2), conto(0), conto(1))
        Next
        ' The detailed summary puts a ledger 1 account of group A.1.2 in area 2, as AreaBilOng does.
        Azienda.Sql(db, "update conti set idgruppi = 'A.1.2' where IdConto = 410")
        For Each riga In {New Object() {400, 300, 0}, New Object() {100, 0, 300}, New Object() {410, 50, 0}, New Object() {400, 0, 50}}
            Azienda.Sql(db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza) values (900, 1, @p0, @p0, @p1, 52, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1)", New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Affitto")
        Next
        ' Funds sent to the branch in 2024, which makes the company's transaction counter.
        Clic(InvioFondi("15/03/2024"), "Command1")
        Azienda.ChiudiForm()
        Menu("Command63")
        Assert.True(Azienda.Visibile("ChiusuraBilancio"))
        Dim f = Azienda.Maschera("ChiusuraBilancio")
        Controllo(f, "DataInizioPeriodo").Text = "01/01/2024"
        Dim data = Controllo(f, "DataDefinitiva")
        data.Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(data, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Clic(f, "Button15")
        Dim registra = Clic(f, "Button17")
        Assert.Equal(New Date(2024, 12, 31), CDate(Azienda.Sql(db, "select IdDataBilancio from progetti where id = 10000001").Rows(0)(0)))
        ' Every account is closed on 31/12/2024; the balance-sheet ones open again on 1/1/2025.
        Dim saldi = Function(dal As Date, al As Date) String.Join(" ", Azienda.Sql(db, "select idconto, sum(eurodepositi - europrelievi) from partitadoppia where datatransazione between @p0 and @p1 and idconto in (100, 200, 210, 220, 400) group by idconto order by idconto", dal, al).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0")))
        Assert.Equal("100:0 200:0 210:0 220:0 400:0", saldi(New Date(2024, 1, 1), New Date(2024, 12, 31)))
        Assert.Equal("100:-1300 200:1000 210:-1000 220:1000", saldi(New Date(2025, 1, 1), New Date(2025, 1, 1)))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_SalvoPn")), registra)
        Assert.Equal({"2 2"}, Azienda.Sql(db, "select distinct d.idareabil, a.idareabil from BilancioRiassuntoDettagliato d inner join AreaBilOng a on a.idconto = d.idconto where d.idconto = 410").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
    End Sub
End Class
