Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The budget forms of ValmeRio on the company of Contabilita: the yearly financial plan of project
''' 10000001 (Gestione_PrevisionaleAnno, its save, duplicate and delete buttons) and the translation
''' table (TraduciTabelle, from the utilities menu).
''' </summary>
Public Class BudgetTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Shared ReadOnly ConBudget As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' The project's budget table, named by its Description, as the budget menu makes it.
        If ConBudget.Add(ditta.Db) Then
            Azienda.Sql(ditta.Db, "update progetti set Description = @p0 where ID = 10000001", "BudgetProgetto")
            Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetProgetto")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
    End Sub

    Private Function Righe() As DataTable
        Return Azienda.Sql(Ditta.Db, "select IdAutonumber, Anno, IdConto, Mese1, DescrizioneAttività from PrevisionaleAnno where IdProposta = 10000001 order by IdAutonumber")
    End Function

    ''' <summary>The plan open with a row filled in: account 100, 2024, 150 in January.</summary>
    Private Function Piano() As Form
        Azienda.Sql(Ditta.Db, "delete from PrevisionaleAnno")
        Dim f = Apri("Gestione_PrevisionaleAnno")
        Controllo(f, "anno").Text = "2024"
        Scegli(f, "DCBItem", 100)
        Controllo(f, "DCAttivita").Text = "Pozzo"
        Controllo(f, "Mese0").Text = "150"
        Return f
    End Function

    ''' <summary>The plan open with the rows saved by its own Save button: account 100 in 2024, one
    ''' row a description, with its January amount.</summary>
    Private Function PianoSalvato(ParamArray righe() As String) As Form
        Azienda.Sql(Ditta.Db, "delete from PrevisionaleAnno")
        Dim f = Apri("Gestione_PrevisionaleAnno")
        For Each r In righe
            Controllo(f, "anno").Text = "2024"
            Scegli(f, "DCBItem", 100)
            Controllo(f, "DCAttivita").Text = r.Split(":"c)(0)
            Controllo(f, "Mese0").Text = r.Split(":"c)(1)
            Clic(f, "Command5")
        Next
        Return f
    End Function

    ''' <summary>Double-clicks the plan's row n, as the user picks a row to change.</summary>
    Private Shared Sub Riga(f As Form, n As Integer)
        Dim g = CType(Controllo(f, "DataGridAtt"), DataGridView)
        g.CurrentCell = g.Rows(n).Cells("IdAutonumber")
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>Runs a job answering Yes to its question boxes.</summary>
    Private Shared Sub Si(lavoro As Action)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then m.DialogResult = DialogResult.Yes : m.Close()
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
        Finally
            t.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub PianoSalvaLaRiga()
        Dim f = Piano()
        Clic(f, "Command5")
        Dim r = Righe()
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal("2024 100 150 Pozzo", r.Rows(0)("Anno") & " " & r.Rows(0)("IdConto") & " " & CDec(r.Rows(0)("Mese1")).ToString("0") & " " & r.Rows(0)("DescrizioneAttività"))
    End Sub

    <Fact>
    Public Sub PianoDuplicaLaRigaScelta()
        Dim f = Piano()
        Clic(f, "Command5")
        Riga(f, 0)
        Clic(f, "Command7")
        Dim r = Righe()
        Assert.Equal(2, r.Rows.Count)
        Assert.Equal(r.Rows(0)("IdConto"), r.Rows(1)("IdConto"))
        Assert.Equal(r.Rows(0)("Mese1"), r.Rows(1)("Mese1"))
    End Sub

    <Fact>
    Public Sub PianoCancellaLaRigaScelta()
        Dim f = Piano()
        Clic(f, "Command5")
        Riga(f, 0)
        Si(Sub() CType(Controllo(f, "Command3"), Button).PerformClick())
        Assert.Equal(0, Righe().Rows.Count)
    End Sub

    <Fact>
    Public Sub PianoNonCancellaSenzaPermesso()
        Dim f = Piano()
        Clic(f, "Command5")
        Riga(f, 0)
        Azienda.Campo("AbilitazioneUtente", "AB_Cancella") = False
        Try
            Dim messaggi = Clic(f, "Command3")
            Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato"))}, messaggi)
            Assert.Equal(1, Righe().Rows.Count)
        Finally
            Azienda.Campo("AbilitazioneUtente", "AB_Cancella") = True
        End Try
    End Sub

    <Fact>
    Public Sub TraduciTabelleScriveLaTraduzione()
        Azienda.Sql(Ditta.Db, "insert into dizionario (Italiano, Inglese, NomeTabella) values (@p0, @p1, @p2)", "Banche", "", "gruppicoge")
        Dim menu = Apri("Avvio_utilities")
        Clic(menu, "Command38")
        Dim f = Azienda.Maschera("TraduciTabelle")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim riga = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(x.Cells("Italiano").Value) = "Banche")
        g.CurrentCell = riga.Cells("Inglese")
        CType(riga.DataBoundItem, DataRowView)("Inglese") = "Banks"
        Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(g.CurrentCell.ColumnIndex, riga.Index))
        Assert.Equal("Banks", CStr(Azienda.Sql(Ditta.Db, "select Inglese from dizionario where Italiano = @p0", "Banche").Rows(0)(0)))
    End Sub

    ''' <summary>The budget report's Analysis on the project's first interim: the cash figures go to a
    ''' workbook that the Save dialog (pressed as the user presses it) writes as the project's CashA file.</summary>
    <Fact>
    Public Sub AnalysisSalvaLaCassaDelProgetto()
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000001", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into datereport (id, KindOfReport, periodo, IdData) values (10000001, 'Report', 1, @p0)", New Date(2024, 6, 30))
        Dim f = Apri("Gestione_BudgetReportAndSALExtra")
        Scegli(f, "DCInterim", CInt(Azienda.Sql(Ditta.Db, "select IdAutoNumber from datereport where id = 10000001").Rows(0)(0)))
        Controllo(f, "DataInizio").Text = "01/01/2024"
        ' The Save dialog opens on a folder of the test's own.
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db)).FullName
        CType(Azienda.Campo("GestisciExcel", "CommonDialog1"), FileDialog).InitialDirectory = cartella
        Dim salva As New Timer With {.Interval = 1000}
        AddHandler salva.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then d.AcceptButton.PerformClick()
                                   Next
                               End Sub
        salva.Start()
        Try
            Clic(f, "Command39")
        Finally
            salva.Dispose()
        End Try
        Using libro As New ClosedXML.Excel.XLWorkbook(IO.Path.Combine(cartella, "CashAONG.xlsx"))
            Dim foglio = libro.Worksheet("ExpForm")
            Dim colonna = foglio.Row(1).CellsUsed().Single(Function(c) c.GetString().ToLower() = "idprogetto").Address.ColumnNumber
            Assert.Equal(10000001.0, foglio.Cell(2, colonna).GetDouble())
        End Using
    End Sub

    ''' <summary>Gestione_PrevisionaleAnno.3: the contribution types offered are 1, 2, 3 and 7 (type 3,
    ''' the one with a recovery account, was missing).</summary>
    <Fact>
    Public Sub IlPianoOffreIlTipoDiContributoTre()
        Azienda.Sql(Ditta.Db, "delete from tipocontributo")
        For Each t In {1, 2, 3, 5, 7}
            Azienda.Sql(Ditta.Db, "insert into tipocontributo (IdTipoContributo, TipoContributo) values (@p0, @p1)", t, "Tipo " & t)
        Next
        Dim f = Apri("Gestione_PrevisionaleAnno")
        Dim tipi = CType(CType(Controllo(f, "DCTipoContributo"), ComboBox).DataSource, DataTable)
        Assert.Equal({1, 2, 3, 7}, tipi.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("IdTipoContributo"))).OrderBy(Function(i) i))
    End Sub

    ''' <summary>Gestione_PrevisionaleAnno.6: another project's 2023 row on the same account, office
    ''' and currency is no carry-over of this project's 2024 row (it was shown as 500).</summary>
    <Fact>
    Public Sub IPrecedentiSonoSoloDelProgetto()
        Dim f = PianoSalvato("Pozzo:150")
        Azienda.Sql(Ditta.Db, "insert into PrevisionaleAnno (IdProposta, DescrizioneAttività, Anno, IdConto, IdValuta, idsedecompetenza, Mese1) select 10000002, @p0, 2023, IdConto, IdValuta, idsedecompetenza, 500 from PrevisionaleAnno where IdProposta = 10000001", "Altro")
        Riga(f, 0)
        Assert.Equal(0D, CDec(Controllo(f, "Precedente").Text))
    End Sub

    ''' <summary>Gestione_PrevisionaleAnno.3: a filter from the summary, with the second row current,
    ''' shows the first row's detail (it showed the second's under the first highlighted).</summary>
    <Fact>
    Public Sub IlFiltroMostraIlDettaglioDellaPrimaRiga()
        Dim f = PianoSalvato("Pozzo:150", "Scuola:250")
        Dim g = CType(Controllo(f, "DataGridAtt"), DataGridView)
        Dim prima = CStr(g.Rows(0).Cells("DescrizioneAttività").Value)
        Riga(f, 1)
        Azienda.Campo("Funzioni_leggi_conto_fornitori", "FiltroConto") = "x"
        CallByName(f, "DataGridFiltra", CallType.Method)
        Assert.Equal(prima, Controllo(f, "DCAttivita").Text)
    End Sub
End Class
