' Rebuilds two SQL views that feed a budget-versus-spending printout for the current project.
' StampaBudgetSpese first drops PreparaStampaSpeseTmp and PreparaStampaSpese, then recreates them
' from SQL text built up in the shared sql variable and run through cn. The first view reads the
' budget table the caller names. It sums an approved figure over a chosen number of interim
' columns, adds revision totals, and attaches per-period and overall realised amounts taken by
' correlated subqueries on the ledger table named in NomeContabilità. The second view reads the
' first and regroups it, casting each sum to decimal(18, 2), so the first must be created before
' it. The procedure reads module state (Id_Progetto, Id_Valuta, NomeContabilità, DataRep) and can
' write defaults back into Id_Valuta, NomeContabilità and its ByRef arguments.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Management


Partial Module StampaRicevuta

    ''' <summary>
    ''' Nome_tabella is pasted into the SQL as a table name, so it must be a valid identifier for a
    ''' table with the budget_, expenses_, Revision and BudgetRevised columns used below. DateArray
    ''' must hold at least N_Interim + 1 boundary dates. DataFine ends the overall realised window.
    ''' DataInizio is only written out as a constant column and filters nothing. Because N_Interim
    ''' and N_revisione are ByRef, the defaults set here flow back to the caller.
    ''' </summary>
    Public Sub StampaBudgetSpese(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef DataInizio As Date)
        ' Start date of the ledger window being written; it is recomputed before every BETWEEN
        ' clause so each subquery gets its own start.
        Dim DataPeriodo As Date
        ' Lets the two DROP VIEW statements fail quietly on a first run, when the views do not
        ' exist yet. It stays in force for the whole procedure, so errors from the CREATE VIEW
        ' executions do not reach the caller either.
        On Error Resume Next
        ' The temporary view is dropped before the final one. Both names are recreated further
        ' down, in dependency order.
        sql = "drop view PreparaStampaSpeseTmp"
        cn.Execute(sql)
        sql = "drop view PreparaStampaSpese"
        cn.Execute(sql)
        ' Id_Valuta is module state, so this default stays set after the call. The value 1001 also
        ' decides below whether the budget_ or the expenses_ columns are summed.
        If IsNt(Id_Valuta) Then Id_Valuta = 1001


        '--Budget approvato e revisione suo
        sql = " CREATE VIEW [PreparaStampaSpeseTmp] AS "
        ' Id_Progetto, Id_Valuta and the two dates are pasted in as literal values, so every row
        ' of the view carries the same constants. This is also why they are left out of the GROUP
        ' BY.
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & Id_Valuta & " as IDValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        ' Each Nome_tabella fragment here is appended without a line break and relies on the
        ' preceding text ending in a space or comma to stay valid SQL.
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "

        ' A default of 1 written here also reaches the caller through ByRef. It fixes how many
        ' realised period columns the loops below generate.
        If IsNt(N_Interim) Then N_Interim = 1

        ' When Id_Valuta equals 1001 the approved figure is taken from the budget_ columns; any
        ' other value uses the expenses_ columns with the same pattern.
        If Id_Valuta = 1001 Then
            ' Case n adds the first n columns of the fixed sequence budget_1_1, budget_2_1,
            ' budget_1_2, budget_2_2, budget_1_3 and so on, inside a single sum. For example,
            ' N_Interim = 5 yields sum(budget_1_1 + budget_2_1 + budget_1_2 + budget_2_2 +
            ' budget_1_3). Any value not matched, including 0, negatives and anything above 12,
            ' falls to Case Else.
            Select Case N_Interim
                Case 1
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1) As BudgetApproved,  "
                Case 2
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 3
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & ") As BudgetApproved , "
                Case 4
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 5
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 6
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 7
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 8
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 9
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 10
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 11
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 12
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                ' Case Else adds all twelve columns, so it gives the same result as Case 12.
                Case Else
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
            End Select
        Else

            ' N_Interim was already defaulted before the outer If, so this repeat changes nothing
            ' on this path.
            If IsNt(N_Interim) Then N_Interim = 1
            ' This is the same cumulative pattern over the expenses_ columns. For example,
            ' N_Interim = 3 gives sum(expenses_1_1 + expenses_2_1 + expenses_1_2), still exposed
            ' under the alias BudgetApproved.
            Select Case N_Interim
                Case 1
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1) As BudgetApproved,  "
                Case 2
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 3
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & ") As BudgetApproved , "
                Case 4
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 5
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 6
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 7
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 8
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 9
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 10
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 11
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 12
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case Else
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
            End Select

        End If
        ' The default 0 is written back to the caller and leads to the Case Else branch, which
        ' reports no revision.
        If IsNt(N_revisione) Then N_revisione = 0
        ' FirstBudgetRevised is always the sum of the table's own BudgetApproved column, which is
        ' a different value from the BudgetApproved alias built above from interim columns. For
        ' N_revisione = 3, revision becomes sum(Revision1) + sum(Revision2) + sum(Revision3), and
        ' BudgetRevised is sum(BudgetRevised3).
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As BudgetRevised  "
            Case 2

                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as BudgetRevised  "
            Case 3

                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As BudgetRevised  "
            Case 4
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as BudgetRevised  "
            Case 5
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as BudgetRevised  "
            ' Covers 0, negative values and anything above 5. Revision and BudgetRevised become
            ' the constant 0, and only FirstBudgetRevised is still summed.
            Case Else
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", 0 As revision,"
                sql = sql & vbCrLf & "0 as BudgetRevised  "
        End Select

        ' campi budget speso solo con progetto
        sql = sql & vbCrLf & ", "
        ' Each pass appends one realised column and one period-end date column, each followed by a
        ' comma, so the overall BudgetRealizzato column after the loop follows cleanly. When
        ' N_Interim is 0 or less the loop runs no times and no period columns are produced.
        For i = 0 To N_Interim - 1
            ' The pattern CASE WHEN (subquery) IS NULL THEN 0 ELSE (the same subquery) END turns
            ' the NULL that SUM returns over no rows into 0. A period with no postings therefore
            ' shows 0 rather than NULL. The two subquery copies must be kept identical.
            sql = sql & vbCrLf & " CASE WHEN "
            ' NomeContabilità is shared module state and is used directly as the ledger table
            ' name. The fallback set here stays in place after the call.
            If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
            sql = sql & vbCrLf & "("
            ' Ledger rows are matched to the current budget row by IDConto. Each period amount is
            ' debit minus credit, rounded to two decimals. For example, DareRendiconto 500 and
            ' AvereRendiconto 120 on one row contribute 380.00.
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            'cambiato
            DataPeriodo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)
            ' For i > 0 a window starts the day after boundary i; DateSerial rolls past month end,
            ' so 31 Mar + 1 becomes 1 Apr. The first window starts on DateArray(0) itself. With
            ' boundaries 1 Jan, 31 Mar and 30 Jun, period 1 covers 1 Jan to 31 Mar and period 2
            ' covers 1 Apr to 30 Jun. BETWEEN is inclusive, so no day is counted twice.
            If i = 0 Then DataPeriodo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))

            ' The module flag DataRep chooses whether ledger rows are filtered on datatransazione
            ' or on DataReport. The same choice is made in every subquery.
            If Not DataRep Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(DataPeriodo)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(DataPeriodo)

            End If

            ' The window end is boundary i + 1, inclusive, which is why DateArray needs N_Interim
            ' + 1 entries.
            sql = sql & vbCrLf & " and " & StringaData(DateArray(i + 1))
            ' This excludes every ledger row whose transaction (same NumeroTransazione and idsede)
            ' also has a line on any of the three accounts returned below. Whole transactions are
            ' left out, not only the lines that post to those accounts.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            ' The three account ids are fetched while the string is being built and pasted in as
            ' literals, once for each subquery copy.
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
            ' The ELSE branch repeats the subquery written above. Any change to the filter, date
            ' column or exclusion has to be made in both copies.
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            'cambiato
            DataPeriodo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)
            ' This recomputes the same start date as in the WHEN copy, so both halves of the CASE
            ' use an identical window.
            If i = 0 Then DataPeriodo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))

            If Not DataRep Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(DataPeriodo)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(DataPeriodo)

            End If

            ' The same inclusive end boundary as the WHEN copy.
            sql = sql & vbCrLf & " and " & StringaData(DateArray(i + 1))
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " END "
            sql = sql & vbCrLf & " AS "
            ' Columns come out as BudgetRealizzato1, dataPerido1, BudgetRealizzato2, dataPerido2
            ' and so on. The second view refers to these exact spellings, so renaming one means
            ' changing both views. The period-end date is emitted as a constant literal column.
            sql = sql & vbCrLf & " BudgetRealizzato" & (i + 1) & ", " & StringaData(DateArray(i + 1)) & " as dataPerido" & (i + 1) & ","
        Next
        ' The overall realised column applies the same null-to-zero pattern and exclusion rule
        ' over one window, from DateArray(0) to DataFine. It does not use the period boundaries,
        ' so it equals the sum of the period columns only when DataFine matches the last boundary
        ' used.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        'cambiato to paid
        DataPeriodo = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        ' The overall window starts on DateArray(0) itself with no day added, the same start as
        ' period 1.
        If Not DataRep Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataPeriodo)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataPeriodo)

        End If

        ' DataFine is the inclusive end of the overall window, independent of DateArray.
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        ' SUM over no matching rows gives NULL, which is shown as 0.
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        'cambiato!!!!!!
        DataPeriodo = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        ' The ELSE copy must apply the same DataRep choice as the WHEN copy above.
        If Not DataRep Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataPeriodo)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataPeriodo)

        End If
        ' This keeps the same inclusive end date as the WHEN copy, so both halves match.
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "
        sql = sql & vbCrLf & " BudgetRealizzato"
        ' The left joins keep budget rows that have no matching account or title. Those rows get
        ' NULL BudgetItem, category and IdTitolo instead of being dropped.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON " & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left JOIN ContiTitoli ON  Conti.IdTitolo = ContiTitoli.IdTitolo"
        ' Every non-aggregated column except the pasted constants has to be listed here. Rows
        ' sharing account and descriptive fields merge into one. The correlated subqueries are
        ' valid because the IDConto they refer to is grouped.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"

        ' No line break is added here. The comma ending the previous fragment keeps the
        ' concatenated column list valid.
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "
        ' Any failure here is ignored because of Resume Next, and the second view is then built
        ' against whatever PreparaStampaSpeseTmp currently is.
        cn.Execute(sql)

        ' This name was already dropped at the start, so an error here is expected and ignored
        ' before the view is recreated.
        sql = " DROP VIEW [PreparaStampaSpese] "
        cn.Execute(sql)

        ' The final view re-aggregates the temporary view by its descriptive columns and casts
        ' every sum to decimal(18, 2).
        sql = " CREATE VIEW [PreparaStampaSpese] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " IDprogetto,"
        ' IDValuta is pasted in again as a literal rather than read from the temporary view, so it
        ' does not need to appear in the GROUP BY.
        sql = sql & Id_Valuta & " as IDValuta, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " datafine,"
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"
        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " IdTitolo,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution,"
        ' The casts fix the output precision at two decimals whatever types the source columns
        ' have.
        sql = sql & vbCrLf & " cast(SUM(BudgetApproved)  AS decimal(18, 2)) AS BudgetApproved,"
        sql = sql & vbCrLf & " cast(SUM(FirstBudgetRevised)  AS decimal(18, 2)) AS FirstBudgetRevised,"
        sql = sql & vbCrLf & " cast(SUM(revision)  AS decimal(18, 2)) AS revision,"
        sql = sql & vbCrLf & " cast(SUM(BudgetRevised)  AS decimal(18, 2)) AS BudgetRevised,"
        ' This uses the same N_Interim value as the first loop, possibly defaulted above, so the
        ' column names requested here match the ones created in the temporary view.
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " cast(SUM(BudgetRealizzato" & i + 1 & ")  AS decimal(18, 2)) AS BudgetRealizzato" & i + 1 & ","
            sql = sql & vbCrLf & " dataPerido" & i + 1 & ","
        Next
        ' This is the last select item and carries no trailing comma, so the FROM clause can
        ' follow directly.
        sql = sql & vbCrLf & " cast(SUM(BudgetRealizzato)  AS decimal(18, 2)) AS BudgetRealizzato"
        sql = sql & vbCrLf & " From PreparaStampaSpeseTmp"
        ' This groups by every column selected unaggregated. IDValuta is the exception because it
        ' is a literal.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IDprogetto, "
        sql = sql & vbCrLf & " DataInizio, "
        sql = sql & vbCrLf & " datafine, "
        sql = sql & vbCrLf & " BudgetItem, "
        sql = sql & vbCrLf & " category, "
        sql = sql & vbCrLf & " ContoReport, "
        sql = sql & vbCrLf & " IdTitolo, "
        sql = sql & vbCrLf & " NomeConto, "
        sql = sql & vbCrLf & " PContribution, "
        ' The dataPerido columns are selected without aggregation, so they must be grouped. They
        ' are constants and never split a group.
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " dataPerido" & i + 1 & ","
        Next
        ' O_Contribution closes the GROUP BY list with no comma, which is why the period loop sits
        ' before it.
        sql = sql & vbCrLf & " O_Contribution "
        ' This creates the view the printout reads. Like the other executions, an error here does
        ' not reach the caller.
        cn.Execute(sql)


    End Sub


End Module
