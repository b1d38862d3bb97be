Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The budget report of the head-office project 10000001 (Gestione_BudgetReportAndSALExtra) with a
''' cost account 700 of the Nairobi project and its twin 710 of the head office, on the company of
''' Contabilita; and the exchange-rate text files of the currency menu (Avvio_Cambi).
''' </summary>
Public Class BudgetCambiTxtTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        For Each conto In {New Object() {700, 10000002}, New Object() {710, 10000001}}
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro) select @p0, @p1, 'B.1.1', 'B.1.1', @p2, 52, 'B.1', 4 where not exists (select 1 from conti where IdConto = @p0)", conto(0), "Pozzi", conto(1))
        Next
        ' The project's dates, which the report form reads on loading.
        Azienda.Sql(db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000001", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(db, "delete from partitadoppia")
        Azienda.Sql(db, "delete from partitadoppiaExtra")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
    End Sub

    ''' <summary>Two postings of 50 on the Nairobi project's account 700, in March 2024.</summary>
    Private Sub DueMovimenti()
        For Each n In {1, 2}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, DataReport, IdConto, IdValuta, IdProgetto, idprogettorendiconto, IdSede, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi) values (@p0, @p1, @p1, 700, 1001, 10000002, 10000002, 1, 50, 0, 50, 0)", n, New Date(2024, 3, n))
        Next
    End Sub

    ''' <summary>The report form of the project opened from the budget menu, on 2024.</summary>
    Private Shared Function Rendiconto() As Form
        Dim f = Apri("Gestione_BudgetReportAndSALExtra")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Return f
    End Function

    ''' <summary>SAL's Command24 (VisualizzaSaldiExtra), the Nairobi project picked: its account 700 is
    ''' listed with the balance of its two postings.</summary>
    <Fact>
    Public Sub ISaldiDaImportareElencanoIlContoDelProgettoScelto()
        DueMovimenti()
        Clic(Rendiconto(), "Command24")
        Dim f = Azienda.Maschera("VisualizzaSaldiExtra")
        Scegli(f, "DcProgetto", 10000002)
        Dim righe = CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
        Assert.Equal({"700 100"}, righe.Select(Function(r) r.Cells("IDConto").Value & " " & CDec(r.Cells("Saldo in Euro").Value).ToString("0")))
    End Sub

    ''' <summary>The two postings copied onto the head office's account 710 (partitadoppiaExtra):
    ''' SAL's Command40 lists the account, and its double-click opens Movimenti_contoExtra on them.</summary>
    <Fact>
    Public Sub IlDoppioClicSulContoMostraISuoiMovimenti()
        DueMovimenti()
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaExtra (NumeroTransazione, DataTransazione, DataReport, IdConto, IdValuta, IdProgetto, idprogettorendiconto, IdProgettoAdmin, IdSede, IdSedeCompetenza, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, IdOrigine) select NumeroTransazione, DataTransazione, DataReport, 710, IdValuta, 10000001, 10000001, 10000002, 1, 1, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, IDTransazione from partitadoppia")
        Clic(Rendiconto(), "Command40")
        Dim g = CType(Controllo(Azienda.Maschera("VisualizzaSaldiRendicontiExtra"), "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells(0)
        Azienda.ModaliChiuse(
            Sub()
                Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
                ' The movements form fills its grid when it is activated.
                For i = 1 To 50
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Next
            End Sub)
        Dim movimenti = CType(Controllo(Azienda.Maschera("Movimenti_contoExtra"), "DataGrid1"), DataGridView)
        Assert.Equal({"1 50", "2 50"}, movimenti.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("NumeroTransazione").Value & " " & CDec(r.Cells("EuroDepositi").Value).ToString("0")))
    End Sub

    ''' <summary>Runs a job answering its message boxes in turn, accepting the folder dialog it opens
    ''' and each file dialog with the next of the given files typed in its name box; returns the
    ''' texts of the message boxes.</summary>
    Friend Shared Function Dialoghi(lavoro As Action, file As String(), ParamArray risposte() As DialogResult) As List(Of String)
        Dim n = 0, k = 0
        Dim testi As New List(Of String)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If d.GetType().Name = "MessageBoxForm" Then
                                       testi.Add(CStr(d.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(d)))
                                       d.DialogResult = If(n < risposte.Length, risposte(n), DialogResult.OK)
                                       n += 1
                                       d.Close()
                                   ElseIf d.Modal AndAlso d.AcceptButton IsNot Nothing Then
                                       If k < file.Length Then
                                           For Each c In Tutti(d).Where(Function(x) TypeOf x Is ComboBox AndAlso x.Visible)
                                               c.Text = file(k)
                                           Next
                                           k += 1
                                       End If
                                       d.AcceptButton.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
        Finally
            t.Dispose()
        End Try
        Return testi
    End Function

    Private Shared Iterator Function Tutti(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In Tutti(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>Exports the InforEuro, Banca d'Italia and UN rate tables as the currency menu does
    ''' (Command7, to a folder of the test's own), the InforEuro table holding a rate for KES, then
    ''' empties that table; returns the folder.</summary>
    Private Function Esporta() As String
        Azienda.Sql(Ditta.Db, "delete from CambiInfoEuro")
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 142.35)", New Date(2024, 3, 1), New Date(2024, 3, 31))
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "Cambi")).FullName
        Dim f = Apri("Avvio_Cambi")
        CType(f.GetType().GetField("_FolderBrowserDialog1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = cartella
        Dialoghi(Sub() Azienda.Evento(Controllo(f, "Command7"), "OnClick", EventArgs.Empty), {})
        Azienda.Sql(Ditta.Db, "delete from CambiInfoEuro")
        Return cartella
    End Function

    Private Function CambiInfoEuro() As String()
        Return Azienda.Sql(Ditta.Db, "select IsoValuta, Inizio, Fine, Tasso from CambiInfoEuro").Rows.Cast(Of DataRow).Select(Function(x) String.Join(" ", x.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("dd/MM/yyyy"), If(TypeOf v Is Double, CDbl(v).ToString("0.00"), CStr(If(IsDBNull(v), "-", v))))))).ToArray()
    End Function

    ''' <summary>A rate exported by the currency menu comes back in by its "Tables Import Exchange
    ''' Rates" (Command19): Yes to the InforEuro table, its file picked, No to the other two.</summary>
    <Fact>
    Public Sub UnCambioEsportatoRientraConLImportazioneDeiCambi()
        Dim cartella = Esporta()
        Dim f = Azienda.Maschera("Avvio_Cambi")
        Dialoghi(Sub() Azienda.Evento(Controllo(f, "Command19"), "OnClick", EventArgs.Empty), {IO.Path.Combine(cartella, "CambiInforEuro.txt")}, DialogResult.Yes, DialogResult.No, DialogResult.No)
        Assert.Equal({"KES 01/03/2024 31/03/2024 142,35"}, CambiInfoEuro())
    End Sub

    ''' <summary>The same files come back in by the Synchro menu's "Import Exchange Rates" (Command9),
    ''' which asks for the three files in turn.</summary>
    <Fact>
    Public Sub UnCambioEsportatoRientraConLImportazioneDelSynchro()
        Dim cartella = Esporta()
        Dim f = Apri("Avvio_Synchro")
        Dim file = {"CambiInforEuro.txt", "CambiUIC.txt", "CambiUN.txt"}.Select(Function(x) IO.Path.Combine(cartella, x)).ToArray()
        Dialoghi(Sub() Azienda.Evento(Controllo(f, "Command9"), "OnClick", EventArgs.Empty), file)
        Assert.Equal({"KES 01/03/2024 31/03/2024 142,35"}, CambiInfoEuro())
    End Sub
End Class
