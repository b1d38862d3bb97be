' Rebuilds two SQL Server views: StampaBudgetVis, with one row per budget account of a project
' holding summed amounts and eighteen date columns, and DateReport followed by NomePc, with the
' project's header dates. The single routine drops each view, assembles its CREATE VIEW text in
' the shared Ssql string and runs it on the shared connection cn. It reads and sets module-level
' state: N_revisione from an open budget form, Nome_tabella from F_TabBudget, Id_Valuta, and
' ArrDate, which is read only after CaricaDateReport has run for the project. Errors are ignored
' while dropping and shown in a message box while creating.
Partial Module FunzioniBudget

    ''' <summary>
    ''' The parameter is ByRef so that a substitution can be undone for the caller. When
    ''' IsNothing.IsNt returns True for the argument, project 10000001 is used for the whole build,
    ''' and C_Progetto is set back to 0 before Exit Sub. Flag records that the swap happened.
    ''' </summary>
    Public Sub EsportaAggiornaBudgetInterims(Optional ByRef C_Progetto As Double = 0)

        Dim Flag As Boolean

        ' Drop fails when the view does not exist, so errors are ignored until the budget columns are built.
        On Error Resume Next

        If IsNothing.IsNt(C_Progetto) Then

            Flag = True

            C_Progetto = 10000001

        End If


        Ssql = "drop view StampaBudgetVis"

        cn.Execute(Ssql)

        ' CaricaDateReport is called with the project already chosen, before any form is checked.
        ' The Else branch below calls it a second time.
        CaricaDateReport(C_Progetto)

        ' The open form decides where the revision number comes from. With Gestione_BudgetTabUn
        ' open, nothing is assigned, so N_revisione keeps whatever value it already holds.
        If IsLd("Gestione_BudgetTabUn") = True Then


        ElseIf IsLd("Gestione_BudgetReportAndSAL") = True Then

            VariabiliComuni.N_revisione = (Gestione_BudgetReportAndSAL.Revisions.Text)

        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") = True Then

            VariabiliComuni.N_revisione = (Gestione_BudgetReportAndSALExtra.Revisions.Text)

        Else

            CaricaDateReport(C_Progetto)

        End If

        ' The first view's FROM, joins and grouping are built on this table name, so it must be
        ' set before the SELECT text is assembled.
        VariabiliComuni.Nome_tabella = VerificaEsistenzaBudget.F_TabBudget(C_Progetto)

        Ssql = " CREATE VIEW [StampaBudgetVis] AS "
        Ssql = Ssql & vbCrLf & " SELECT TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & C_Progetto & " as IDprogetto, "
        '<---- valuta
        Ssql = Ssql & vbCrLf & Nome_tabella & ".IDValuta, "
        Ssql = Ssql & vbCrLf & StringaData(F_DateStart(C_Progetto)) & " as DataInizio, "
        ' datafine takes the later of the extension date and the end date. When the two are equal,
        ' the end date is used.
        If F_DateProroga(C_Progetto) > F_DateEnd(C_Progetto) Then
            Ssql = Ssql & vbCrLf & StringaData(F_DateProroga(C_Progetto))
        Else
            Ssql = Ssql & vbCrLf & StringaData(F_DateEnd(C_Progetto))
        End If
        Ssql = Ssql & vbCrLf & " as datafine, "

        Ssql = Ssql & vbCrLf & Nome_tabella & ".idconto, "
        Ssql = Ssql & vbCrLf & " tipi_di_conto.BudgetItem as BudgetItem,"
        Ssql = Ssql & vbCrLf & " tipi_di_conto.TipoConto as TipoConto,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtipoconto,"


        Ssql = Ssql & vbCrLf & Nome_tabella & ".ContoReport, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".NomeConto, "
        '<-----deve farla solo se è la lire
        If IsNothing.IsNt(Id_Valuta) Then

            Id_Valuta = ValutaIdeale.F_ValutaReport(C_Progetto)

        End If

        ' From here on, a failing statement shows its message at L0 and Resume Next carries on
        ' with the following statement, so a skipped fragment can leave Ssql incomplete before it
        ' is executed. Before this line the Resume Next set at the start is active, so failures in
        ' the date lookups above pass silently.
        On Error GoTo L0

        ' Currency 1001 sums BudgetApproved and the budget_ columns. Any other currency sums
        ' budgetproposal and the expenses_ columns. Both branches use the same output names and
        ' order.
        If Id_Valuta = 1001 Then

            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision5) AS decimal(18, 2)) As revision5,"
            ' CLng turns the Revisions text into a number repeated on every row. Text that is not
            ' numeric raises an error handled at L0.
            Ssql = Ssql & vbCrLf & CLng(N_revisione) & " as Revisione"
            ' The budget columns interleave the two suffix digits: for k from 1 to 6, Budget(2k-1)
            ' sums _1_k and Budget(2k) sums _2_k, so Budget7 is budget_1_4 and Budget8 is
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

            ' Eighteen dates become constant columns Data0 to Data17, identical on every row, so
            ' ArrDate must hold at least indexes 0 to 17.
            For i = 0 To 17

                Ssql = Ssql & vbCrLf & ", " & StringaData(ArrDate(i)) & " as Data" & i

            Next

        Else

            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision5) AS decimal(18, 2)) As revision5,"
            Ssql = Ssql & vbCrLf & CLng(N_revisione) & " as Revisione"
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

            For i = 0 To 17

                Ssql = Ssql & vbCrLf & ", " & StringaData(ArrDate(i)) & " as Data" & i

            Next

        End If

        Ssql = Ssql & vbCrLf & ", conti.number"
        Ssql = Ssql & vbCrLf & " FROM " & Nome_tabella & "  "
        Ssql = Ssql & vbCrLf & " left JOIN conti ON "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " left JOIN tipi_di_conto ON "
        Ssql = Ssql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"
        '<---- piano di riparto
        Ssql = Ssql & vbCrLf & " GROUP BY "

        Ssql = Ssql & vbCrLf & " tipi_di_conto.BudgetItem,"
        Ssql = Ssql & vbCrLf & " tipi_di_conto.TipoConto,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtipoconto,"

        Ssql = Ssql & vbCrLf & Nome_tabella & ".idconto, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idValuta, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".ContoReport, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".NomeConto, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".PContribution,  "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idValuta "
        Ssql = Ssql & vbCrLf & ", conti.number"

        ' This also holds in the default case where the argument was empty. The UNION adds each
        ' account of project 10000001 with idmastro 3 and an idgruppi starting with B, with all
        ' amounts zero and fixed dates. Its columns must match the first SELECT in count and
        ' order, so a column added above needs a partner here. UNION also removes rows that are
        ' identical across both halves.
        If C_Progetto = 10000001 Then
            Ssql = Ssql & vbCrLf & "  UNION SELECT TOP 100 PERCENT"
            Ssql = Ssql & vbCrLf & " 10000001 as IDprogetto,"
            Ssql = Ssql & vbCrLf & " 1001 as IDValuta,"

            Ssql = Ssql & vbCrLf & StringaData("01/01/2014") & "   as DataInizio,"
            Ssql = Ssql & vbCrLf & StringaData("31/12/2026")
            Ssql = Ssql & vbCrLf & "  as datafine,"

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

            ' These fixed dates fill Data0 to Data17 in the same positions as the ArrDate columns
            ' of the first half.
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2014-1-1', 102)   as Data0"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2014-12-31', 102)   as Data1"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2015-12-31', 102)   as Data2"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2016-12-31', 102)   as Data3"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2017-12-31', 102)   as Data4"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2018-12-31', 102)   as Data5"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2019-12-31', 102)   as Data6"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2020-12-31', 102)   as Data7"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2021-12-31', 102)   as Data8"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2022-12-31', 102)   as Data9"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2023-12-31', 102)   as Data10"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2024-12-31', 102)   as Data11"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '2026-12-31', 102)   as Data12"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '1899-12-30', 102)   as Data13"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '1899-12-30', 102)   as Data14"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '1899-12-30', 102)   as Data15"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '1899-12-30', 102)   as Data16"
            Ssql = Ssql & vbCrLf & " ,  CONVERT(DATETIME, '1899-12-30', 102)   as Data17"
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


        On Error GoTo L0

        ' A failing CREATE VIEW is reported at L0 and execution goes on, so the date view below is
        ' rebuilt even when this one is missing.
        cn.Execute(Ssql)
        On Error Resume Next

        ' The view name carries NomePc, so each value of NomePc gets its own date view. The drop
        ' ignores a view that does not exist.
        cn.Execute("DROP VIEW [DateReport" & NomePc & "]")
        On Error GoTo L0

        Ssql = " CREATE VIEW [DateReport" & NomePc & "] AS ("
        Ssql = Ssql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' Unlike StampaBudgetVis, datafine here is IdDateProroga alone, with no comparison to the
        ' end date.
        Ssql = Ssql & vbCrLf & " ID as IDprogetto, Titolobreve, IdDateStart as DataInizio, IdDateProroga as datafine, IdValutaReport"

        For i = 0 To 17

            Ssql = Ssql & vbCrLf & ", " & StringaData(ArrDate(i)) & " as Data" & i

        Next

        Ssql = Ssql & vbCrLf & " FROM Progetti"
        ' C_Progetto is written straight into the text, so the view holds at most the row of that
        ' one project; in the default case that is 10000001.
        Ssql = Ssql & vbCrLf & " WHERE ID = " & C_Progetto
        Ssql = Ssql & vbCrLf & " )"

        cn.Execute(Ssql)

        ' 0 is restored only when the substitution happened, so a caller passing a real project
        ' gets it back unchanged.
        If Flag Then

            C_Progetto = 0

        End If

        ' Exit Sub keeps the normal path from falling into the handler below.
        Exit Sub

' Resume Next returns to the statement after the one that failed, so each error costs one message
' box and the routine continues.
L0:     MsgBox(Err.Description)

        Resume Next

    End Sub

End Module
