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
End Class
