Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the budget management of a project (Gestione_budget, opened by the budget
''' menu's ComBudget1, and its balances window GestioneBudgetVisualizzaSaldi): the balances of a
''' revision had an extra parenthesis in their query, closing the budget saved its summary row
''' without the project, F3 in the budget box saved the amount before converting it, and F3 in the
''' first period's box wrote over the account's budget.
''' </summary>
Public Class SvisteGestioneBudgetTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Shared ReadOnly ConBudget As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' The project's budget table, named by its Description, with account 100 at 1000 euro.
        If ConBudget.Add(ditta.Db) Then
            Azienda.Sql(ditta.Db, "update progetti set Description = @p0, IdFinanziatore = 1 where ID = 10000001", "BudgetSaldi78")
            Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetSaldi78")
            Azienda.Sql(ditta.Db, "insert into BudgetSaldi78 (ID, IDConto, IDValuta, NumeroConto, NomeConto, ContoReport, BudgetApproved, BudgetProposal) values (10000001, 100, 1001, 'C.IV.1.1', @p0, 'C.IV.1.1', 1000, 1000)", "Banca Roma")
            Azienda.Sql(ditta.Db, "insert into progettiarchivio (idprogetto, Description) values (10000001, @p0)", "ONG")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
    End Sub

    ''' <summary>The balances of revision 1 (GestioneBudgetVisualizzaSaldi): account 100, revised to
    ''' 1200 with 200 and 300 in its first two periods, shows a budget of 1200 and a difference of
    ''' 700 (the difference had one closing parenthesis too many, the query failed and the grid
    ''' stayed empty).</summary>
    <Fact>
    Public Sub ISaldiDiUnaRevisioneMostranoLaDifferenza()
        Apri("Avvio_budget")
        Dim pc = CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Azienda.Sql(Ditta.Db, "delete from [TmpRevision" & pc & "]")
        Azienda.Sql(Ditta.Db, "insert into [TmpRevision" & pc & "] (IDConto, ContoReport, BudgetApproved, BudgetRevised1, Budget_1_1, Budget_2_1) values (100, 'C.IV.1.1', 1000, 1200, 200, 300)")
        Azienda.Campo("VariabiliComuni", "N_revisione") = CShort(1)
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Dim messaggi As List(Of String)
        Try
            messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "GestioneBudgetVisualizzaSaldi", True))
        Finally
            ' The revision is a global of the program; the next tests find it as the login leaves it.
            Azienda.Campo("VariabiliComuni", "N_revisione") = CShort(0)
        End Try
        Assert.Empty(messaggi)
        Dim righe = CType(Controllo(Azienda.Maschera("GestioneBudgetVisualizzaSaldi"), "DataGrid2"), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells("Contoreport").Value) = "C.IV.1.1")
        Assert.Equal({"1200 700"}, righe.Select(Function(r) CDec(r.Cells("Budget").Value).ToString("0") & " " & CDec(r.Cells("Differenza").Value).ToString("0")))
    End Sub

    ''' <summary>Budgets > budget management of the project (ComBudget1), closed with its Command2 and
    ''' the save confirmed: the project's summary row in BudgetRiepilogo is written for the project,
    ''' with no error box (the project id was read from a closed recordset, an error that
    ''' was skipped and left the row without its project).</summary>
    <Fact>
    Public Sub ChiudereIlBudgetRegistraIlRiepilogoDelProgetto()
        Azienda.Sql(Ditta.Db, "delete from BudgetRiepilogo")
        Dim menu = Apri("Avvio_budget")
        Scegli(menu, "DcProg1", 10000001)
        Azienda.Evento(Controllo(menu, "DcProg1"), "OnLeave", EventArgs.Empty)
        Clic(menu, "ComBudget1")
        Dim messaggi = Clic(Azienda.Maschera("Gestione_budget"), "Command2")
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_Salvo"))}, messaggi)
        Dim t = Azienda.Sql(Ditta.Db, "select Idprogetto from BudgetRiepilogo")
        Assert.Equal({"10000001"}, t.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "NULL", CStr(r(0)))))
    End Sub

    ''' <summary>Budget management of a project reported in KES at a budget rate of 1,25
    ''' (Gestione_budget): the account's row double-clicked, 1000 typed in the budget box and F3
    ''' pressed: the box shows 800,00 and the row's proposal holds the same 800 (it stored the typed
    ''' 1000, and the converted amount shown was never saved).</summary>
    <Fact>
    Public Sub F3NelBudgetSalvaLImportoConvertito()
        Dim f = BudgetInKes()
        Dim box = Controllo(f, "BudgetApproved")
        box.Text = "1000"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyUp", New KeyEventArgs(Keys.F3)))
        Dim r = Azienda.Sql(Ditta.Db, "select BudgetProposal from [TmpRevision" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "]").Rows(0)
        Assert.Equal("800,00 800", box.Text & " " & CDec(r(0)).ToString("0"))
    End Sub

    ''' <summary>The same project, 500 typed in the first period's box and F3 pressed: the period
    ''' holds the converted 400 and the account's proposal stays 1000 (the period's amount was
    ''' written over the proposal).</summary>
    <Fact>
    Public Sub F3NelPrimoPeriodoNonToccaIlBudget()
        Dim f = BudgetInKes()
        Dim box = Controllo(f, "Budget_1_1")
        box.Text = "500"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyUp", New KeyEventArgs(Keys.F3)))
        Dim r = Azienda.Sql(Ditta.Db, "select Expenses_1_1, BudgetProposal from [TmpRevision" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "]").Rows(0)
        Assert.Equal("400 1000", CDec(r(0)).ToString("0") & " " & CDec(r(1)).ToString("0"))
    End Sub

    ''' <summary>Opens the budget management of a project reported in KES at a budget rate of 1,25
    ''' with one account, approved 800 and proposed 1000, and double-clicks its row.</summary>
    Private Function BudgetInKes() As Form
        Apri("Avvio_budget")
        Dim pc = CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        If Azienda.Sql(Ditta.Db, "select * from progetti where ID = 10000046").Rows.Count = 0 Then
            Azienda.Sql(Ditta.Db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateStart) values (10000046, @p0, 2, 0, 1002, @p1)", "Pozzi KES", New Date(2024, 1, 1))
            Azienda.Sql(Ditta.Db, "insert into progettitermine (id, idprogettoprincipale, Rendiconto, TassoBudget) values (10000046, 0, 30, 1.25)")
        End If
        Azienda.Sql(Ditta.Db, "delete from [TmpRevision" & pc & "]")
        Azienda.Sql(Ditta.Db, "insert into [TmpRevision" & pc & "] (IDConto, IDValuta, ContoReport, NomeConto, BudgetApproved, BudgetProposal) values (100, 1002, 'C.IV.1.1', @p0, 800, 1000)", "Banca Roma")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000046.0
        Dim f = Apri("Gestione_budget")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty))
        Return f
    End Function
End Class
