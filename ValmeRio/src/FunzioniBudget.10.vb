' Builds database views that summarise a project's budget table per account, with title levels,
' revision totals and twelve period columns, plus a view of the project's report dates. Each view
' name gets ApriDbSede.NomePc appended, so different values of that name keep separate views, and
' each view is dropped before it is recreated. PreparaBudgetXlsBis reads the project, currency,
' table name and revision from shared module variables, and it ends by calling CreaViewDateReport.
' PreparaBudgetSerieXls builds the same budget view from the values passed to it. Errors are shown
' in a message box, and execution then goes on rather than stopping.
Imports VB = Microsoft.VisualBasic

Partial Module FunzioniBudget

    ''' <summary>
    ''' Builds the EstraiBudget view for Id_Progetto from the table named by F_TabBudget, then the
    ''' DateReport view. It reads and may change the shared Id_Progetto, Id_Valuta, N_revisione,
    ''' Nome_tabella and Ssql. C_Progetto is used only for CaricaDateReport.
    ''' </summary>
    Public Sub PreparaBudgetXlsBis(Optional ByRef C_Progetto As Double = 0)

        Dim SiRemove As Boolean
        ' While Resume Next is active, a failed DROP VIEW does not stop the run, for example when
        ' the view does not exist yet.
        On Error Resume Next

        '07-12-2022 cancella la view per sicurezza prima di ricrearla
        Ssql = "drop view EstraiBudget" + ApriDbSede.NomePc
        cn.Execute(Ssql)

        ' Date loading runs before Err.Clear, so an error raised here does not trigger the check
        ' that follows the revision read.
        CaricaDateReport(C_Progetto)

        ' Clears any earlier error so that the Err.Number check below only reacts to a failure
        ' while reading the revision text.
        Err.Clear()
        If IsLd("Gestione_BudgetTabUn") Then

        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then

            ' A non-numeric revision makes CShort fail; the error is shown and no view is
            ' built. The first matching form wins, and Gestione_BudgetTabUn
            ' leaves N_revisione unchanged.
            N_revisione = CShort(Gestione_BudgetReportAndSAL.Revisions.Text)
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            N_revisione = CShort(Gestione_BudgetReportAndSALExtra.Revisions.Text)

        End If
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If

        ' Without a project, the view is built for 10000001. SiRemove records this so that
        ' Id_Progetto goes back to 0 once the views are made.
        If IsNt(Id_Progetto) Then
            SiRemove = True
            Id_Progetto = 10000001

        End If

        ' N_titoli controls how many title levels (T1, T2, T3) go into the view.
        Dim N_titoli As Integer = F_ContaTitoli(Id_Progetto)
        Nome_tabella = F_TabBudget(Id_Progetto)
        ' Deletes budget rows whose idconto has no match in Conti. Without this step, the left
        ' joins below would keep those rows with NULL account, title and group columns.
        sql = "delete from " + Nome_tabella
        sql = sql + " where not exists (Select idconto from Conti where idconto = " + Nome_tabella + ".idconto)"
        cn.Execute(sql)

        ' DataMigliore holds the same start date. The view's datafine is the later of the end and
        ' start dates. For example, a start of 1 March with an end of 1 February gives datafine 1
        ' March.
        Dim DateStart As Date = F_DateStart(Id_Progetto)
        Dim DataMigliore As Date = F_DateStart(Id_Progetto)

        Dim DateEnd As Date = F_DateEnd(Id_Progetto)

        Ssql = " CREATE VIEW [EstraiBudget" + ApriDbSede.NomePc + "] AS ("
        Ssql = Ssql + vbCrLf + " SELECT TOP 100 PERCENT "
        ' The project id goes in as a literal constant column, not as a table column.
        Ssql = Ssql & vbCrLf & Id_Progetto & " as IDprogetto, "
        Ssql = Ssql + vbCrLf + Nome_tabella + ".IDValuta, "


        Ssql = Ssql + vbCrLf + StringaData(DateStart) + " as DataInizio, "
        If DateEnd > DataMigliore Then
            Ssql = Ssql + vbCrLf + StringaData(DateEnd)
        Else
            Ssql = Ssql + vbCrLf + StringaData(DataMigliore)
        End If

        Ssql = Ssql + vbCrLf + " as datafine, "

        Ssql = Ssql + vbCrLf + Nome_tabella + ".idconto, "


        Ssql = Ssql + vbCrLf + " Contititoli.T1,"
        Ssql = Ssql + vbCrLf + " Contititoli.Dt1,"

        ' The same N_titoli tests are repeated in the GROUP BY, so the title columns that are
        ' selected are also grouped. With N_titoli = 2, the view has T1, Dt1, T2 and Dt2, but no
        ' T3 or Dt3.
        If N_titoli > 1 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T2,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt2,"
        End If
        If N_titoli > 2 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T3,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt3,"
        End If


        Ssql = Ssql + vbCrLf + " Contititoli.BudgetItem as BudgetItem,"

        Ssql = Ssql + vbCrLf + " ContiTitoli.Titolo ,"


        Ssql = Ssql + vbCrLf + " conti.category,"
        Ssql = Ssql + vbCrLf + " conti.idtitolo,"
        Ssql = Ssql + vbCrLf + Nome_tabella + ".ContoReport, "
        Ssql = Ssql + vbCrLf + Nome_tabella + ".NomeConto, "
        Ssql = Ssql + vbCrLf + "Gruppicoge.BudgetItem AS PdC, "
        Ssql = Ssql + vbCrLf + " Conti.UnMisura, "
        Ssql = Ssql + vbCrLf + " Conti.Quant, "
        Ssql = Ssql + vbCrLf + " Conti.Price , "


        ' When Id_Valuta is empty, it is filled from the project's report currency, and the value
        ' stays in the shared variable after this call.
        If IsNt(Id_Valuta) Then
            Id_Valuta = F_ValutaReport(Id_Progetto)
        End If
        ' The currency chooses where the figures come from. For 1001, the view sums BudgetApproved
        ' and the budget_x_y columns. For any other currency, it sums budgetproposal and the
        ' expenses_x_y columns. The revision columns are the same in both branches.
        If Id_Valuta = 1001 Then
            'sempre euro 
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision5) AS decimal(18, 2)) As revision5,"
            '31.08.20 aggiorn N_rev come globale classico
            Ssql = Ssql & vbCrLf & N_revisione & " as Revisione"
            ' BudgetN is taken from budget_a_b, where b is N divided by 2 and rounded up, and a is
            ' 1 for odd N and 2 for even N. For example, Budget7 comes from budget_1_4 and
            ' Budget10 from budget_2_5. Each sum is cast to decimal(18, 2).
            Ssql = Ssql + vbCrLf + " ,cast( sum(budget_1_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_3 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_3 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_4 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_4 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_6"
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql + vbCrLf + ", cast(sum(budget_2_6)  AS decimal(18, 2)) as Budget12"
        Else
            '26.04.22 in valuta diversa prende da Extras
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_tabella + ".Revision5) AS decimal(18, 2)) As revision5,"
            '31.08.20 aggiorn N_rev come globale classico
            Ssql = Ssql & vbCrLf & N_revisione & " as Revisione"
            ' The period layout matches the other branch, with expenses_a_b in place of
            ' budget_a_b, so Budget1 to Budget12 keep the same names whatever the currency.
            Ssql = Ssql + vbCrLf + " ,cast( sum(expenses_1_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_3 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_3 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_4 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_4 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_6"
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql + vbCrLf + ", cast(sum(expenses_2_6)  AS decimal(18, 2)) as Budget12"

        End If

        Ssql = Ssql + vbCrLf + ", conti.number"

        ' Left joins keep every remaining budget row, even where the account has no title or no
        ' Gruppicoge group.
        Ssql = Ssql + vbCrLf + " FROM " + Nome_tabella + "  "
        '32.08.22 left join conti invece di inner
        Ssql = Ssql + vbCrLf + " left JOIN conti ON " + Nome_tabella + ".idconto = conti.idconto"
        Ssql = Ssql + vbCrLf + " left JOIN contititoli ON conti.IDtitolo = contititoli.IDtitolo"
        Ssql = Ssql + vbCrLf + "  left JOIN Gruppicoge ON Gruppicoge.idGruppo = Conti.idGruppoCoge"
        ' Every column that is not aggregated in the select list appears here. Adding a selected
        ' column without listing it here would make CREATE VIEW fail.
        Ssql = Ssql + vbCrLf + " GROUP BY "
        Ssql = Ssql + vbCrLf + " Contititoli.T1,"
        Ssql = Ssql + vbCrLf + " Contititoli.Dt1,"

        If N_titoli > 1 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T2,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt2,"
        End If
        If N_titoli > 2 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T3,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt3,"
        End If


        Ssql = Ssql + vbCrLf + " Contititoli.BudgetItem ,"
        Ssql = Ssql + vbCrLf + " ContiTitoli.Titolo ,"
        Ssql = Ssql + vbCrLf + " conti.category,"
        Ssql = Ssql + vbCrLf + " conti.idtitolo,"
        Ssql = Ssql + vbCrLf + Nome_tabella + ".idconto, "
        Ssql = Ssql + vbCrLf + Nome_tabella + ".idValuta, "
        Ssql = Ssql + vbCrLf + Nome_tabella + ".ContoReport, "
        Ssql = Ssql + vbCrLf + Nome_tabella + ".NomeConto, "
        ' PContribution is grouped but not selected, so rows of one account that differ only in
        ' PContribution come out as separate lines with the same visible columns.
        Ssql = Ssql + vbCrLf + Nome_tabella + ".PContribution,  "
        '10.02.20 Finales
        Ssql = Ssql + vbCrLf + Nome_tabella + ".idValuta "

        Ssql = Ssql + vbCrLf + ", conti.number"
        Ssql = Ssql + vbCrLf + ", Gruppicoge.BudgetItem  "
        Ssql = Ssql + vbCrLf + ", Conti.UnMisura "
        Ssql = Ssql + vbCrLf + ", Conti.Quant"
        Ssql = Ssql + vbCrLf + ", Conti.Price"

        Ssql = Ssql + vbCrLf + ")"




        ' From here, an error shows its message and Resume Next continues. A failed CREATE VIEW
        ' therefore still leads on to the DateReport view and the Id_Progetto reset.
        On Error GoTo ContinuaErrore

        cn.Execute(Ssql)
        ' The DateReport view is built for the project the budget view used, which can be 10000001
        ' when no project was set.
        CreaViewDateReport(Id_Progetto)
        If SiRemove Then
            Id_Progetto = 0
        End If

    Exit Sub
ContinuaErrore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds the same EstraiBudget view from the arguments instead of the shared project, currency
    ''' and table variables. It does not read a revision, does not delete rows, does not compare the
    ''' dates and does not build the DateReport view.
    ''' </summary>
    Public Sub PreparaBudgetSerieXls(ByVal Nome_Tabella As String, ByVal C_Progetto As Double, ByVal C_Valuta As Double, ByVal DateStart As Date, ByVal DateEnd As Date)

        On Error Resume Next

        'cancella la view per sicurezza prima di ricrearla
        Ssql = "drop view [EstraiBudget" + ApriDbSede.NomePc + "]"
        cn.Execute(Ssql)

        ' The title-level count comes from the project passed in, so the T2/T3 columns depend on
        ' C_Progetto, not on Id_Progetto.
        Dim N_titoli As Integer = F_ContaTitoli(C_Progetto)
        Ssql = " CREATE VIEW [EstraiBudget" + ApriDbSede.NomePc + "] AS ("
        Ssql = Ssql + vbCrLf + " SELECT TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & C_Progetto & " as IDprogetto, "
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".IDValuta, "
        Ssql = Ssql + vbCrLf + StringaData(DateStart) + " as DataInizio, "
        ' datafine is taken as DateEnd exactly as passed, even when it is earlier than DateStart.
        Ssql = Ssql + vbCrLf + StringaData(DateEnd)
        Ssql = Ssql + vbCrLf + " as datafine, "

        Ssql = Ssql + vbCrLf + Nome_Tabella + ".idconto, "


        Ssql = Ssql + vbCrLf + " Contititoli.T1,"
        Ssql = Ssql + vbCrLf + " Contititoli.Dt1,"

        If N_titoli > 1 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T2,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt2,"
        End If
        If N_titoli > 2 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T3,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt3,"
        End If


        Ssql = Ssql + vbCrLf + " Contititoli.BudgetItem as BudgetItem,"

        Ssql = Ssql + vbCrLf + " ContiTitoli.Titolo ,"


        Ssql = Ssql + vbCrLf + " conti.category,"
        Ssql = Ssql + vbCrLf + " conti.idtitolo,"
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".ContoReport, "
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".NomeConto, "
        Ssql = Ssql + vbCrLf + "Gruppicoge.BudgetItem AS PdC, "
        Ssql = Ssql + vbCrLf + " Conti.UnMisura, "
        Ssql = Ssql + vbCrLf + " Conti.Quant, "
        Ssql = Ssql + vbCrLf + " Conti.Price , "

        '28.3.23 Se non euro prende budget definitivo dall'estratto contabile
        If C_Valuta = 1001 Then
            'sempre euro 
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision5) AS decimal(18, 2)) As revision5,"
            ' Revisione is always the constant 5 in this view, whatever revision is selected on
            ' any form.
            Ssql = Ssql & vbCrLf & " 5 as Revisione"
            Ssql = Ssql + vbCrLf + " ,cast( sum(budget_1_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_3 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_3 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_4 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_4 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_2_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql + vbCrLf + ",cast(sum(budget_1_6"
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql + vbCrLf + ", cast(sum(budget_2_6)  AS decimal(18, 2)) as Budget12"
        Else
            '28.3.23 in valuta diversa prende da Extras
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision1) AS decimal(18, 2)) As revision1,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision2) AS decimal(18, 2)) As revision2,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision3) AS decimal(18, 2)) As revision3,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision4) AS decimal(18, 2)) As revision4,"
            Ssql = Ssql & vbCrLf & "cast(sum(" + Nome_Tabella + ".Revision5) AS decimal(18, 2)) As revision5,"
            Ssql = Ssql & vbCrLf & " 5 as Revisione"
            Ssql = Ssql + vbCrLf + " ,cast( sum(expenses_1_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_1 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_2 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_3 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_3 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_4 "
            Ssql = Ssql + vbCrLf + " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_4 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_2_5 "
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql + vbCrLf + ",cast(sum(expenses_1_6"
            Ssql = Ssql + vbCrLf + " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql + vbCrLf + ", cast(sum(expenses_2_6)  AS decimal(18, 2)) as Budget12"

        End If

        Ssql = Ssql + vbCrLf + ", conti.number"

        Ssql = Ssql + vbCrLf + " FROM " + Nome_Tabella + "  "
        '32.08.22 left join conti invece di inner
        Ssql = Ssql + vbCrLf + " left JOIN conti ON " + Nome_Tabella + ".idconto = conti.idconto"
        Ssql = Ssql + vbCrLf + " left JOIN contititoli ON conti.IDtitolo = contititoli.IDtitolo"
        Ssql = Ssql + vbCrLf + "  left JOIN Gruppicoge ON Gruppicoge.idGruppo = Conti.idGruppoCoge"
        ' This GROUP BY has no PContribution, so rows of one account are merged into a single line
        ' even when their PContribution values differ.
        Ssql = Ssql + vbCrLf + " GROUP BY "
        Ssql = Ssql + vbCrLf + " Contititoli.T1,"
        Ssql = Ssql + vbCrLf + " Contititoli.Dt1,"

        If N_titoli > 1 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T2,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt2,"
        End If
        If N_titoli > 2 Then
            Ssql = Ssql + vbCrLf + " Contititoli.T3,"
            Ssql = Ssql + vbCrLf + " Contititoli.Dt3,"
        End If


        Ssql = Ssql + vbCrLf + " Contititoli.BudgetItem ,"
        Ssql = Ssql + vbCrLf + " ContiTitoli.Titolo ,"
        Ssql = Ssql + vbCrLf + " conti.category,"
        Ssql = Ssql + vbCrLf + " conti.idtitolo,"
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".idconto, "
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".idValuta, "
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".ContoReport, "
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".NomeConto, "
        '10.02.20 Finales
        Ssql = Ssql + vbCrLf + Nome_Tabella + ".idValuta "

        Ssql = Ssql + vbCrLf + ", conti.number"
        Ssql = Ssql + vbCrLf + ", Gruppicoge.BudgetItem  "
        Ssql = Ssql + vbCrLf + ", Conti.UnMisura "
        Ssql = Ssql + vbCrLf + ", Conti.Quant"
        Ssql = Ssql + vbCrLf + ", Conti.Price"

        Ssql = Ssql + vbCrLf + ")"




        ' After the drop, errors are reported in a message box, and Resume Next continues past
        ' them.
        On Error GoTo ContinuaErrore

        cn.Execute(Ssql)

    Exit Sub
ContinuaErrore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Recreates the DateReport view as the single Progetti row for C_progetto, with its stored
    ''' dates, report currency and eighteen extra date columns taken from ArrDate.
    ''' </summary>
    Public Sub CreaViewDateReport(ByVal C_progetto As Double)
        ' A missing project ends the call before any view is dropped, so an earlier DateReport
        ' view stays in place.
        If IsNt(C_progetto) Then
            Exit Sub
        End If
        ' ArrDate is read right after this call for the same project. Calling CaricaDateReport
        ' first means the Data columns belong to C_progetto.
        CaricaDateReport(C_progetto)
        On Error Resume Next
        ' Dropping first lets CREATE VIEW succeed, and a failure here, such as when the view does
        ' not exist, is ignored.
        cn.Execute("DROP VIEW [DateReport" + ApriDbSede.NomePc + "]")
        On Error GoTo ContinuaErrore
        Ssql = " CREATE VIEW [DateReport" + ApriDbSede.NomePc + "] AS ("

        Ssql = Ssql + vbCrLf + " SELECT TOP 100 PERCENT "
        Ssql = Ssql + vbCrLf + " ID as IDprogetto, TitoloBreve, IdDateStart as DataInizio, IdDateProroga as datafine, IdValutaReport"

        ' The loop adds Data0 to Data17, eighteen literal date columns that are the same for the
        ' project row.
        For i = 0 To 17
            Ssql = Ssql + vbCrLf + ", " & StringaData(ArrDate(i)) + " as Data" + CStr(i)
        Next
        Ssql = Ssql + vbCrLf + " FROM Progetti"
        ' Filtering on ID keeps the view to at most one row. If no Progetti row has that ID, the
        ' view is empty.
        Ssql = Ssql + vbCrLf + " WHERE ID = " + CStr(C_progetto)
        Ssql = Ssql + vbCrLf + " )"
        cn.Execute(Ssql)

        Exit Sub
' Like the other handlers, this one shows the error and resumes at the next statement, so a failed
' CREATE VIEW ends the sub without rethrowing.
ContinuaErrore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
   
End Module
