' Builds a SQL view named EstraiBudget plus NomePc that sums one project's budget table by account
' and title level, then calls CreaViewDateReport. Both procedures drop the old view, load report
' dates, and read the revision number from whichever budget form is loaded. Both use a fixed
' project id while Id_Progetto is null, and both build SELECT and GROUP BY with the same optional
' title columns. PreparaBudgetXls gets its table from F_TabBudget and first deletes rows whose
' account no longer exists in Conti. PreparaBudgetXlsStdTemplate takes the table name as an
' argument, skips that delete and also groups on PContribution. They read and overwrite shared
' state such as cn, Ssql, Id_Progetto, Id_Valuta and N_revisione.
Partial Module FunzioniBudget
    ''' <summary>
    ''' C_Progetto is passed only to CaricaDateReport. The project written into the SQL is the
    ''' shared Id_Progetto.
    ''' </summary>
    Public Sub PreparaBudgetXls(Optional ByRef C_Progetto As Double = 0)
        Dim TotColonneTitoli As Integer

        ' Until the CREATE VIEW below, errors are skipped silently, including the drop when no
        ' view exists yet.
        On Error Resume Next
        
        Dim DataInizio As Date
        Dim DataInizio1 As Date
        Dim DataFine As Date
        ' Dropping first frees the name for CREATE VIEW. Since the name includes NomePc, each
        ' NomePc value keeps a separate view.
        Ssql = "drop view [EstraiBudget" & NomePc & "]"
        cn.Execute(Ssql)
        CaricaDateReport(C_Progetto)
        ' The checks run in order and the first loaded form wins. If Gestione_BudgetTabUn is
        ' loaded, N_revisione keeps its earlier value even when a report form is open too.
        If IsLd("Gestione_BudgetTabUn") = True Then
        ElseIf IsLd("Gestione_BudgetReportAndSAL") = True Then
            N_revisione = My.Forms.Gestione_BudgetReportAndSAL.Revisions.Text
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            N_revisione = My.Forms.Gestione_BudgetReportAndSALExtra.Revisions.Text
        End If
        Dim b As Boolean

        ' b records that Id_Progetto was null so the end of the procedure can clear the
        ' substituted id again. It is then set to 0, not back to null.
        If IsNt(Id_Progetto) Then
            b = True
            Id_Progetto = 10000001
        End If
        ' TotColonneTitoli decides which title levels appear. With 1 only T1 and Dt1 appear; with
        ' 2, T2 and Dt2 are added; with 3 or more, T3 and Dt3 are added too. The same tests are
        ' repeated in GROUP BY, and both places must change together.
        TotColonneTitoli = F_ContaTitoli(Id_Progetto)
        Nome_tabella = F_TabBudget(Id_Progetto)
        ' Deletes stored budget rows whose idconto has no match in Conti, so every remaining row
        ' finds its account in the conti join below. This changes table data, not only the view.
        sql = "delete from " & Nome_tabella
        sql = sql & " where not exists (Select idconto from Conti where idconto = " & Nome_tabella & ".idconto)"
        cn.Execute(sql)

        ' DataInizio1 reads the same start value again and is used only to choose datafine.
        DataInizio = F_DateStart(Id_Progetto)
        DataInizio1 = F_DateStart(Id_Progetto)
        DataFine = F_DateEnd(Id_Progetto)

        ' Project id, dates and revision are written into the view as literals, so the view keeps
        ' the values of this call until it is rebuilt.
        Ssql = " CREATE VIEW [EstraiBudget" & NomePc & "] AS ("
        Ssql = Ssql + vbCrLf & " SELECT TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & Id_Progetto & " as IDprogetto, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".IDValuta, "

        Ssql = Ssql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        ' datafine is the later of end and start. When the end date equals or precedes the start
        ' date, both DataInizio and datafine carry the start date.
        If DataFine > DataInizio1 Then
            Ssql = Ssql & vbCrLf & StringaData(DataFine)
        Else
            Ssql = Ssql & vbCrLf & StringaData(DataInizio1)
        End If
        Ssql = Ssql & vbCrLf & " as datafine, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idconto, "
        Ssql = Ssql & vbCrLf & " Contititoli.T1,"
        Ssql = Ssql & vbCrLf & " Contititoli.Dt1,"
        If TotColonneTitoli > 1 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T2,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt2,"
        End If
        If TotColonneTitoli > 2 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T3,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt3,"
        End If
        Ssql = Ssql & vbCrLf & " Contititoli.BudgetItem as BudgetItem,"
        Ssql = Ssql & vbCrLf & " ContiTitoli.Titolo ,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtitolo,"
        Ssql = Ssql & vbCrLf & Nome_tabella & ".ContoReport, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".NomeConto, "
        Ssql = Ssql + vbCrLf & "Gruppicoge.BudgetItem AS PdC, "

        Ssql = Ssql & vbCrLf & " Conti.UnMisura, "
        Ssql = Ssql & vbCrLf & " Conti.Quant, "
        Ssql = Ssql & vbCrLf & " Conti.Price , "

        ' Id_Valuta is looked up only when null, so a value left by an earlier call is kept and
        ' decides the branch below.
        If IsNt(Id_Valuta) Then
            Id_Valuta = F_ValutaReport(Id_Progetto)
        End If

        ' When Id_Valuta is 1001, totals come from BudgetApproved and the budget_i_j columns;
        ' otherwise they come from budgetproposal and expenses_i_j. Both branches produce the same
        ' aliases, so the view keeps one shape.
        If Id_Valuta = 1001 Then
            ' Every sum is cast to decimal(18, 2), so the view returns totals rounded to two
            ' decimals.
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision5) AS decimal(18, 2)) As revision5,"
            ' Val gives 0 when the revision text does not start with a number. The invariant
            ' culture keeps a dot as decimal mark, so the literal stays valid SQL under any
            ' locale. No comma follows because the next fragment opens with one.
            Ssql = Ssql & vbCrLf & Val(N_revisione).ToString(System.Globalization.CultureInfo.InvariantCulture) & " as Revisione"

            ' Source budget_i_j becomes Budget(2*(j-1)+i). For example, budget_1_2 gives 2*1+1 =
            ' Budget3 and budget_2_4 gives 2*3+2 = Budget8, ending with budget_2_6 as Budget12.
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
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_tabella & ".Revision5) AS decimal(18, 2)) As revision5,"
            Ssql = Ssql & vbCrLf & Val(N_revisione).ToString(System.Globalization.CultureInfo.InvariantCulture) & " as Revisione"

            ' Same numbering as the other branch over expenses_i_j. For example, expenses_2_3
            ' gives 2*2+2 = Budget6.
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
        Ssql = Ssql & vbCrLf & ", conti.number"
        ' Left joins keep budget rows whose account has no title or coge group. Those columns come
        ' back null, and such rows are summed together under the null values.
        Ssql = Ssql & vbCrLf & " FROM " & Nome_tabella & "  "
        Ssql = Ssql & vbCrLf & " left JOIN conti ON " & Nome_tabella & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " left JOIN contititoli ON conti.IDtitolo = contititoli.IDtitolo"
        Ssql = Ssql + vbCrLf & " " & " left JOIN Gruppicoge ON Gruppicoge.idGruppo = Conti.idGruppoCoge"
        ' Every non-aggregated column of the SELECT must be listed here. A column added above
        ' without its match here makes CREATE VIEW fail.
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " Contititoli.T1,"
        Ssql = Ssql & vbCrLf & " Contititoli.Dt1,"
        If TotColonneTitoli > 1 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T2,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt2,"
        End If
        If TotColonneTitoli > 2 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T3,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt3,"
        End If
        Ssql = Ssql & vbCrLf & " Contititoli.BudgetItem ,"
        Ssql = Ssql & vbCrLf & " ContiTitoli.Titolo ,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtitolo,"
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idconto, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idValuta, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".ContoReport, "
        Ssql = Ssql & vbCrLf & Nome_tabella & ".NomeConto, "
        ' PContribution is not grouped on, so an account with several distinct PContribution
        ' values still yields a single row.
        Ssql = Ssql & vbCrLf & Nome_tabella & ".idValuta "
        Ssql = Ssql & vbCrLf & ", conti.number"
        ' The SELECT renames this column to PdC, but grouping must use the source column name.
        Ssql = Ssql + vbCrLf & ", Gruppicoge.BudgetItem  "
        Ssql = Ssql + vbCrLf & ", Conti.UnMisura "
        Ssql = Ssql + vbCrLf & ", Conti.Quant"
        Ssql = Ssql + vbCrLf & ", Conti.Price"
        Ssql = Ssql & vbCrLf & ")"

        ' From here errors go to ERR_, so a failing CREATE VIEW is shown to the user instead of
        ' being skipped.
        On Error GoTo ERR_
        cn.Execute(Ssql)

        ' Because ERR_ resumes at the next statement, this runs even when the view could not be
        ' created.
        CreaViewDateReport(Id_Progetto)

        If b = True Then
            Id_Progetto = 0
        End If
        Exit Sub
ERR_:
        ' After the message, execution continues after the failing statement, so the Id_Progetto
        ' reset below still happens.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same view as PreparaBudgetXls, but built from the table the caller names. VB names ignore
    ''' case, so this parameter hides the shared Nome_tabella, which is left unchanged. No orphan
    ''' delete runs here.
    ''' </summary>
    Public Sub PreparaBudgetXlsStdTemplate(ByVal Nome_Tabella As String, Optional ByRef C_Progetto As Double = 0)
        Dim TotColonneTitoli As Integer
        On Error Resume Next

        Dim DataInizio As Date
        Dim DataInizio1 As Date
        Dim DataFine As Date
        Ssql = "drop view [EstraiBudget" & NomePc & "]"
        cn.Execute(Ssql)
        ' As in PreparaBudgetXls, C_Progetto only feeds the report dates.
        CaricaDateReport(C_Progetto)
        ' The first loaded form wins. With Gestione_BudgetTabUn loaded, the previous N_revisione
        ' is kept.
        If IsLd("Gestione_BudgetTabUn") = True Then
        ElseIf IsLd("Gestione_BudgetReportAndSAL") = True Then
            N_revisione = My.Forms.Gestione_BudgetReportAndSAL.Revisions.Text
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            N_revisione = My.Forms.Gestione_BudgetReportAndSALExtra.Revisions.Text
        End If
        Dim b As Boolean

        ' A null Id_Progetto is replaced for the whole build and set to 0, not null, at the end.
        If IsNt(Id_Progetto) Then
            b = True
            Id_Progetto = 10000001
        End If
        ' The same TotColonneTitoli tests appear again in GROUP BY and must stay in step with
        ' these.
        TotColonneTitoli = F_ContaTitoli(Id_Progetto)
        DataInizio = F_DateStart(Id_Progetto)
        DataInizio1 = F_DateStart(Id_Progetto)
        DataFine = F_DateEnd(Id_Progetto)

        Ssql = " CREATE VIEW [EstraiBudget" & NomePc & "] AS ("

        Ssql = Ssql + vbCrLf & " SELECT TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & Id_Progetto & " as IDprogetto, "
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".IDValuta, "

        Ssql = Ssql & vbCrLf & StringaData(DataInizio) & " as DataInizio, "
        ' If the end date does not come after the start date, datafine repeats the start date.
        If DataFine > DataInizio1 Then
            Ssql = Ssql & vbCrLf & StringaData(DataFine)
        Else
            Ssql = Ssql & vbCrLf & StringaData(DataInizio1)
        End If
        Ssql = Ssql & vbCrLf & " as datafine, "
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".idconto, "

        Ssql = Ssql & vbCrLf & " Contititoli.T1,"
        Ssql = Ssql & vbCrLf & " Contititoli.Dt1,"
        If TotColonneTitoli > 1 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T2,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt2,"
        End If
        If TotColonneTitoli > 2 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T3,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt3,"
        End If
        Ssql = Ssql & vbCrLf & " Contititoli.BudgetItem as BudgetItem,"
        Ssql = Ssql & vbCrLf & " ContiTitoli.Titolo ,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " conti.idtitolo,"
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".ContoReport, "
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".NomeConto, "
        Ssql = Ssql + vbCrLf & "Gruppicoge.BudgetItem AS PdC, "
        Ssql = Ssql & vbCrLf & " Conti.UnMisura, "
        Ssql = Ssql & vbCrLf & " Conti.Quant, "
        Ssql = Ssql & vbCrLf & " Conti.Price , "

        ' Filled only when null, so an earlier Id_Valuta decides the source columns.
        If IsNt(Id_Valuta) Then
            Id_Valuta = F_ValutaReport(Id_Progetto)
        End If

        ' Branch on Id_Valuta as in PreparaBudgetXls: BudgetApproved with budget_i_j, or
        ' budgetproposal with expenses_i_j, under the same aliases.
        If Id_Valuta = 1001 Then
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision5) AS decimal(18, 2)) As revision5,"
            ' The revision text becomes a numeric literal with a dot decimal mark, or 0 when it
            ' does not start with a number.
            Ssql = Ssql & vbCrLf & Val(N_revisione).ToString(System.Globalization.CultureInfo.InvariantCulture) & " as Revisione"
            ' budget_i_j maps to Budget(2*(j-1)+i). For example, budget_1_3 gives 2*2+1 = Budget5.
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
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" & Nome_Tabella & ".Revision5) AS decimal(18, 2)) As revision5,"
            Ssql = Ssql & vbCrLf & Val(N_revisione).ToString(System.Globalization.CultureInfo.InvariantCulture) & " as Revisione"
            ' The same mapping applies here: expenses_1_6 gives 2*5+1 = Budget11.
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
        Ssql = Ssql & vbCrLf & ", conti.number"
        Ssql = Ssql & vbCrLf & " FROM " & Nome_Tabella & "  "
        ' Without the orphan delete, rows whose idconto is missing from Conti stay in the view,
        ' with null account, title and group columns.
        Ssql = Ssql & vbCrLf & " left JOIN conti ON " & Nome_Tabella & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " left JOIN contititoli ON conti.IDtitolo = contititoli.IDtitolo"
        Ssql = Ssql + vbCrLf & "  left JOIN Gruppicoge ON Gruppicoge.idGruppo = Conti.idGruppoCoge"
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " Contititoli.T1,"
        Ssql = Ssql & vbCrLf & " Contititoli.Dt1,"
        If TotColonneTitoli > 1 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T2,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt2,"
        End If
        If TotColonneTitoli > 2 Then
            Ssql = Ssql & vbCrLf & " Contititoli.T3,"
            Ssql = Ssql & vbCrLf & " Contititoli.Dt3,"
        End If
        Ssql = Ssql & vbCrLf & " Contititoli.BudgetItem ,"
        Ssql = Ssql & vbCrLf & " ContiTitoli.Titolo ,"
        Ssql = Ssql & vbCrLf & " conti.category,"

        Ssql = Ssql & vbCrLf & " conti.idtitolo,"
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".idconto, "
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".idValuta, "
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".ContoReport, "

        Ssql = Ssql & vbCrLf & Nome_Tabella & ".NomeConto, "
        ' PContribution is grouped on here although it is not selected. An account whose rows
        ' carry two PContribution values therefore yields two rows with identical visible columns,
        ' each summing its own part.
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".PContribution,  "
        Ssql = Ssql & vbCrLf & Nome_Tabella & ".idValuta "
        Ssql = Ssql & vbCrLf & ", conti.number"

        Ssql = Ssql + vbCrLf & ", Gruppicoge.BudgetItem  "
        Ssql = Ssql + vbCrLf & ", Conti.UnMisura "
        Ssql = Ssql + vbCrLf & ", Conti.Quant"
        Ssql = Ssql + vbCrLf & ", Conti.Price"
        Ssql = Ssql & vbCrLf & ")"

        ' Only the CREATE VIEW onwards reports errors. Earlier statements are skipped silently on
        ' error.
        On Error GoTo ERR_
        cn.Execute(Ssql)

        ' This runs even after a failed CREATE VIEW, because ERR_ resumes at the next statement.
        CreaViewDateReport(Id_Progetto)

        ' Clears the substituted project id, leaving 0 in Id_Progetto.
        If b = True Then
            Id_Progetto = 0
        End If
        Exit Sub
ERR_:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
