Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs that copy postings, whose idpagamento the entry forms and the split leave NULL, into a
''' table or work table of their own, on a new company as run.sh makes it (AziendaNuova) with the
''' offices, projects and accounts of Contabilita, a cost account and the transit account of the
''' splits: a second split of a split cost, the correction of a split, the extra ledger's start.
''' </summary>
Public Class IdPagamentoNulloTests
    Inherits Contabilita
    Implements IClassFixture(Of AziendaNuova)

    Public Sub New(ditta As AziendaNuova)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from conti where IdConto = 500").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Affitti")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (500, @p0, 'D.7.9', 'D.7.9', 10000001, 52, 'D.07', 2, 1)", "Transitorio")
            Azienda.Sql(db, "update TabellaContiUtili set IDConto = 500 where ID = 16")
        End If
    End Sub

    ''' <summary>Runs a job answering Yes to each message box it shows.</summary>
    Friend Shared Sub Si(lavoro As Action)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then m.DialogResult = DialogResult.Yes : m.Close()
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
            Application.DoEvents()
        Finally
            t.Dispose()
        End Try
    End Sub

    ''' <summary>A cost paid from the bank, posted by SQL as the journal entry posts it (no payment type).</summary>
    Private Sub Spesa(numero As Integer, ParamArray righe As Object())
        For Each riga As Object() In righe
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 60, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)", numero, New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Affitto")
        Next
    End Sub

    ''' <summary>Book-Keeping > Command2 (RipartizioneSpese) > Ripartisci Riga on the cost line of a
    ''' posting, then one share to the Nairobi project confirmed with Enter and Yes to "Contabilizzo?".</summary>
    Private Sub Quota(numero As Integer, importo As String, descrizione As String)
        Apri("Avvio_contabilita")
        Clic(Azienda.Maschera("Avvio_contabilita"), "Command2")
        Dim r = Azienda.Maschera("RipartizioneSpese")
        Controllo(r, "Text1").Text = CStr(numero)
        Scegli(r, "DataCombo1", 1)
        Dim g = CType(Controllo(r, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("numerotransazione").Value) = numero).Cells("numerotransazione")
        Clic(r, "Command1")
        Dim f = Azienda.Maschera("M_Partitadoppia_Ripartisci")
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSede", 2)
        Scegli(f, "DcBItem", 400)
        Controllo(f, "Description").Text = descrizione
        Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Controllo(f, "Data").Text = "10/05/2024"
        Controllo(f, "Data_report").Text = "10/05/2024"
        Controllo(f, "Importo").Text = importo
        Si(Sub() Azienda.Evento(Controllo(f, "Importo"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>A cost split once is split again: the second share is posted (the first split's
    ''' rows, posted with no payment type, stopped the work table TempLggBis on its NOT NULL
    ''' idpagamento and left rrcd1 open, so the share was never posted).</summary>
    <Fact>
    Public Sub UnaSpesaGiaRipartitaSiRipartisceAncora()
        Spesa(940, New Object() {400, 100, 0}, New Object() {100, 0, 100})
        Quota(940, "100", "Affitto Nairobi")
        Quota(940, "100", "Affitto Nairobi 2")
        Dim righe = Azienda.Sql(Ditta.Db, "select idconto, idprogettorendiconto, eurodepositi - europrelievi from partitadoppia where description = @p0 order by numerotransazione, idconto", "Affitto Nairobi 2")
        Assert.Equal("400:10000001:-100 500:10000001:100 400:10000002:100 500:10000002:-100", String.Join(" ", righe.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & x(1) & ":" & CDec(x(2)).ToString("0"))))
    End Sub

    ''' <summary>The correction of a split over several lines (M_RipartisciCorMR, as Correggi opens
    ''' it on a share) opens and saves without an error: the work table TempLgg took the postings'
    ''' NULL idpagamento.</summary>
    <Fact>
    Public Sub LaCorrezioneDiUnaRipartizioneSiApreESiSalva()
        Spesa(920, New Object() {400, 60, 0}, New Object() {400, 40, 0}, New Object() {100, 0, 100})
        Quota(920, "60", "Affitto Nairobi")
        Dim numero = Ultima()
        Azienda.Campo("VariabiliComuni", "N_transizione") = CDbl(numero)
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1.0
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim f = Azienda.Maschera("M_RipartisciCorMR")
        messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(f, "OnActivated", EventArgs.Empty)))
        messaggi.AddRange(Clic(f, "Command2"))
        Assert.DoesNotContain(messaggi, Function(m) m.Contains("NULL"))
        ' The share is posted again over the origin's two cost lines, 60 and 40 of 100.
        Assert.Equal("400:24-0 400:36-0 500:0-60", Movimenti(numero))
    End Sub

    ''' <summary>Budgets > Report Extra-Accounting (Gestione_BudgetReportAndSALExtra) > Inizializza
    ''' (Command36), Yes to replacing: a rent posted by the journal entry (I_partita_doppia_ConValuta)
    ''' is copied into the extra ledger.</summary>
    <Fact>
    Public Sub InizializzaCopiaNelLibroExtraUnaPrimaNota()
        Dim f = Apri("I_partita_doppia_ConValuta")
        Controllo(f, "Data").Text = "15/03/2024"
        Scegli(f, "DcProgetto", 10000001)
        Controllo(f, "Data_report").Text = "15/03/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Data_report"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Scegli(f, "DataCombo3", 1001)
        For Each riga In {New String() {"400", "Eurodepositi"}, New String() {"100", "Europrelievi"}}
            Azienda.ModaliChiuse(Sub()
                                     Scegli(f, "DCBItem", CInt(riga(0)))
                                     Controllo(f, "Description").Text = "Affitto marzo"
                                     Controllo(f, riga(1)).Text = "250"
                                     Azienda.Evento(Controllo(f, riga(1)), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                                 End Sub)
        Next
        Clic(f, "Command1")
        Dim numero = Ultima()
        Azienda.ChiudiForm()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateEnd = @p2, IdDateProroga = @p2 where ID = 10000001", "BudgetRoma", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetRoma")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Dim report = Apri("Gestione_BudgetReportAndSALExtra")
        Controllo(report, "DataInizio").Text = "01/01/2024"
        Controllo(report, "DataFine").Text = "31/12/2024"
        Si(Sub() Azienda.Evento(Controllo(report, "Command36"), "OnClick", EventArgs.Empty))
        Dim righe = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi, europrelievi from partitadoppiaExtra where numerotransazione = @p0 order by idconto", numero)
        Assert.Equal("100:0-250 400:250-0", String.Join(" ", righe.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0") & "-" & CDec(x(2)).ToString("0"))))
    End Sub
End Class
