' Builds a SQL view that feeds the budget Excel report. The single routine drops the view named
' EstraiBudget plus NomePc, assembles a CREATE VIEW statement in the shared Ssql string, and runs
' it on the shared connection cn. Rows from the table named by NomeTabellaBdg.NomeTabellaBudget
' are joined to conti and tipi_di_conto and summed per account. The currency in Id_Valuta decides
' whether approved-budget columns or proposal and expense columns are read. The view is replaced
' on every call, so readers see whatever the latest call built.
Partial Module FunzioniXlsBudget

    ''' <summary>
    ''' C_Progetto is written into the view as a literal IDprogetto and also drives the currency
    ''' lookup and the union branch. Only DateArray(17) and DateArray(19) are read, so the array
    ''' must reach index 19.
    ''' </summary>
    Public Sub PreparaReportBudgetXls(ByRef C_Progetto As Double, ByVal DateArray() As Date)
        ' Errors are ignored up to the final Execute, so the drop below passes silently when the
        ' view does not exist yet, and a failing fragment while building the string is simply left
        ' out.
        On Error Resume Next

        ' Dropping first lets CREATE VIEW run on every call; the name carries NomePc, so each
        ' distinct NomePc value gets its own view.
        Ssql = "drop view EstraiBudget" & NomePc
        cn.Execute(Ssql)

        ' The SELECT is wrapped in parentheses that are closed just before execution; project id
        ' and both dates are embedded as literals, so every row of this SELECT carries the same
        ' IDprogetto, DataInizio and datafine.
        Ssql = " CREATE VIEW [EstraiBudget" & NomePc & "] AS ("
        Ssql = Ssql & vbCrLf & " SELECT TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & C_Progetto & " as IDprogetto, "
        Ssql = Ssql & vbCrLf & NomeTabellaBdg.NomeTabellaBudget & ".IDValuta, "
        Ssql = Ssql & vbCrLf & StringaData(DateArray(17)) & " as DataInizio, "
        Ssql = Ssql & vbCrLf & StringaData(DateArray(19))
        Ssql = Ssql & vbCrLf & " as datafine, "
        Ssql = Ssql & vbCrLf & NomeTabellaBdg.NomeTabellaBudget & ".idconto, "
        Ssql = Ssql & vbCrLf & " tipi_di_conto.BudgetItem as BudgetItem,"
        Ssql = Ssql & vbCrLf & " tipi_di_conto.TipoConto as TipoConto,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtipoconto,"
        Ssql = Ssql & vbCrLf & NomeTabellaBdg.NomeTabellaBudget & ".ContoReport, "
        Ssql = Ssql & vbCrLf & NomeTabellaBdg.NomeTabellaBudget & ".NomeConto, "
        ' Id_Valuta is shared state and is fetched from F_ValutaReport only when IsNt(Id_Valuta)
        ' is true, so a value left by an earlier call is reused even if C_Progetto differs.
        If IsNt(Id_Valuta) Then
            Id_Valuta = F_ValutaReport(C_Progetto)
        End If
        ' Currency 1001 reads BudgetApproved and the budget_* columns; any other value reads
        ' budgetproposal and the expenses_* columns under the same aliases, so the view has the
        ' same shape either way.
        If Id_Valuta = 1001 Then

            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved,"

            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision5) AS decimal(18, 2)) As revision5,"


            ' N_revisione is inserted as a constant, so every row reports the same Revisione; this
            ' is the one field without a trailing comma because the next fragment starts with one.
            Ssql = Ssql & vbCrLf & N_revisione & " as Revisione"

            ' Aliases alternate the first index: BudgetN sums budget_1_k when N = 2k-1 and
            ' budget_2_k when N = 2k, e.g. Budget7 is k = 4, budget_1_4, and Budget8 is
            ' budget_2_4.
            Ssql = Ssql & vbCrLf & " ,cast( sum(budget_1_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_3 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_3 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_4 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_4 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_6"
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql & vbCrLf & ", cast(sum(budget_2_6)  AS decimal(18, 2)) as Budget12"

        Else

            ' Same column layout as the 1001 branch, with budgetproposal in place of
            ' BudgetApproved as the first figure.
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved,"


            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision5) AS decimal(18, 2)) As revision5,"


            Ssql = Ssql & vbCrLf & N_revisione & " as Revisione"

            ' Same alternation over expenses_*: Budget3 sums expenses_1_2 and Budget4 sums
            ' expenses_2_2.
            Ssql = Ssql & vbCrLf & " ,cast( sum(expenses_1_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_3 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_3 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_4 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_4 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_6"
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql & vbCrLf & ", cast(sum(expenses_2_6)  AS decimal(18, 2)) as Budget12"

        End If
        ' Appended after the branch so both currencies end the column list with conti.number.
        Ssql = Ssql & vbCrLf & ", conti.number"

        ' Left joins keep budget rows whose idconto has no conti row or whose account type is
        ' missing; those rows get nulls in the conti and tipi_di_conto columns.
        Ssql = Ssql & vbCrLf & " FROM " & NomeTabellaBdg.NomeTabellaBudget & "  "
        Ssql = Ssql & vbCrLf & " left JOIN conti ON "
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " left JOIN tipi_di_conto ON "
        Ssql = Ssql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"
        ' Grouping also includes PContribution, which is not selected, so one account with two
        ' PContribution values yields two rows with identical visible keys.
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " tipi_di_conto.BudgetItem,"
        Ssql = Ssql & vbCrLf & " tipi_di_conto.TipoConto,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtipoconto,"
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".idconto, "
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".idValuta, "
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".ContoReport, "
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".NomeConto, "
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".PContribution,  "
        Ssql = Ssql & vbCrLf & "" & NomeTabellaBdg.NomeTabellaBudget & ".idValuta "
        Ssql = Ssql & vbCrLf & ", conti.number"


        ' For project 10000001 a second SELECT adds one all-zero row per conti account of that
        ' project with idmastro 3 and idgruppi starting with B, with currency fixed at 1001 and
        ' fixed dates that ignore DateArray.
        If C_Progetto = 10000001 Then
            ' Plain UNION drops duplicates, so a row identical in every column across both SELECTs
            ' appears once.
            Ssql = Ssql & vbCrLf & "  UNION SELECT TOP 100 PERCENT"
            Ssql = Ssql & vbCrLf & " 10000001 as IDprogetto,"
            Ssql = Ssql & vbCrLf & " 1001 as IDValuta,"
            Ssql = Ssql & vbCrLf & StringaData("01/01/2014") & "   as DataInizio,"
            Ssql = Ssql & vbCrLf & StringaData("31/12/2026")
            Ssql = Ssql & vbCrLf & "  as datafine,"
            ' Columns must match the first SELECT in count and order (idconto before BudgetItem,
            ' number last), so a column added above must be added here too.
            Ssql = Ssql & vbCrLf & " Conti.idconto,"
            Ssql = Ssql & vbCrLf & "  tipi_di_conto.BudgetItem as BudgetItem,"
            Ssql = Ssql & vbCrLf & "  tipi_di_conto.TipoConto as TipoConto,"
            Ssql = Ssql & vbCrLf & "  conti.category,"
            Ssql = Ssql & vbCrLf & "  conti.idtipoconto,"
            Ssql = Ssql & vbCrLf & " Conti.ContoReport,"
            Ssql = Ssql & vbCrLf & " Conti.NomeConto,"
            Ssql = Ssql & vbCrLf & " 0 as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & " 0 As revision1,"
            Ssql = Ssql & vbCrLf & " 0 As revision2,"
            Ssql = Ssql & vbCrLf & " 0 As revision3,"
            Ssql = Ssql & vbCrLf & " 0 As revision4,"
            Ssql = Ssql & vbCrLf & " 0 As revision5,"
            Ssql = Ssql & vbCrLf & " 0 as Revisione"

            Ssql = Ssql & vbCrLf & ", 0"

            Ssql = Ssql & vbCrLf & " as Budget1"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & "  as Budget2"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & "  as Budget3"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & "  as Budget4"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & "  as Budget5"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & " as Budget6"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & " as Budget7"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & " as Budget8"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & "  as Budget9"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & " as Budget10"
            Ssql = Ssql & vbCrLf & ", 0"
            Ssql = Ssql & vbCrLf & "  as Budget11"
            Ssql = Ssql & vbCrLf & " , 0 as Budget12"
            Ssql = Ssql & vbCrLf & " , conti.number"
            Ssql = Ssql & vbCrLf & "  FROM Conti"
            Ssql = Ssql & vbCrLf & "  left JOIN tipi_di_conto ON"
            Ssql = Ssql & vbCrLf & " conti.idtipoconto = tipi_di_conto.idtipoconto"
            Ssql = Ssql & vbCrLf & " Where"
            Ssql = Ssql & vbCrLf & " conti.idprogetto = 10000001"
            Ssql = Ssql & vbCrLf & " and conti.idmastro = 3"
            Ssql = Ssql & vbCrLf & " and conti.idgruppi like 'B%'"
            Ssql = Ssql & vbCrLf & "  GROUP BY"
            Ssql = Ssql & vbCrLf & "  tipi_di_conto.BudgetItem,"
            Ssql = Ssql & vbCrLf & "  tipi_di_conto.TipoConto,"
            Ssql = Ssql & vbCrLf & "  conti.category,"
            Ssql = Ssql & vbCrLf & "  conti.idtipoconto,"
            Ssql = Ssql & vbCrLf & " Conti.idconto,"
            Ssql = Ssql & vbCrLf & " Conti.ContoReport,"
            Ssql = Ssql & vbCrLf & " Conti.NomeConto,"
            Ssql = Ssql & vbCrLf & " conti.number"
        End If

        ' Closes the parenthesis opened after AS in CREATE VIEW.
        Ssql = Ssql & vbCrLf & ")"

        ' From here a failure jumps to L0 instead of being ignored, so a malformed statement or
        ' database error is reported.
        On Error GoTo L0
        cn.Execute(Ssql)

        Exit Sub
L0:

        ' Shows the error text; Resume Next continues after the failed Execute, which is Exit Sub,
        ' so the routine ends with no view when the earlier drop went through.
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
