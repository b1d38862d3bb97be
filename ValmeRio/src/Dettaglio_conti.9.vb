' Rebuilds a project's account rows in Conti from the per-computer staging table TempConti plus
' NomePc, then brings the project's budget table (named by F_TabBudget) in line with those
' accounts. AggiornaOld runs in fixed phases. It first prunes the budget table of orphaned,
' other-currency and all-zero rows. It then upserts each staging row into Conti and recomputes
' idmastro and idgruppi for each accounting group. Finally it creates or refreshes one budget row
' for each mastro 4 account and copies that row's revision total and first budget back into Conti.
' The recordsets rrcd0, rrcd1 and rrcd5 and the strings sql, TblInput and Tbloutput1 are shared
' form state reused between phases, so each recordset is closed before it is reopened.
Imports ADODB
Partial Friend Class Dettaglio_conti
    Inherits Form

    ''' <summary>
    ''' Errors are trapped only from the On Error statement before the copy loop onwards; failures
    ''' in the pruning and flag queries before it go to the caller. In every phase Passi holds first
    ''' a record count and then the progress increment.
    ''' </summary>
    Private Sub AggiornaOld()
        Execute_Budget_Create()
        IdValuta = F_ValutaReport(Id_Progetto)

        Nome_tabella = F_TabBudget(Id_Progetto)

        Dim Tasso As Decimal = F_TassoBudget(Id_Progetto)

        ' Removes budget rows whose idconto no longer exists in Conti; the correlated subquery
        ' refers to the budget table by its own name, so Nome_tabella must be a plain table name.
        sql = "delete from " & Nome_tabella
        sql = sql & " where not exists (Select idconto from Conti where idconto = " & Nome_tabella & ".idconto)"


        cn.Execute(sql)

        ' Keeps only rows in the project's report currency; the same delete is repeated after
        ' Conti is rebuilt.
        TblInput = "delete from " & Nome_tabella & " where not idvaluta = " & IdValuta

        cn.Execute(TblInput)

        Dim dataInit As Date
        Dim ApprovedInit As Boolean = True
        Dim RevisionsOk As Boolean = True

        Dim StruttAnni As Boolean = False


        ' These updates touch every row of CONTI, not only the current project, so that
        ' Quant+Price below is not NULL just because one operand is.
        sql = "UPDATE CONTI SET Price =0 where Price is null"
        cn.Execute(sql)
        sql = "UPDATE CONTI SET Quant =0 where Quant is null"
        cn.Execute(sql)

        ' With GROUP BY IdProgetto the query returns no row when the project has no accounts,
        ' leaving both flags at their defaults; otherwise RevisionsOk becomes False as soon as any
        ' revisions value is non-null.
        sql = " Select "
        sql = sql & vbCrLf & " Sum(FirstBudget) as FirstBudget"
        sql = sql & vbCrLf & " , Sum(revisions) as revisions "
        sql = sql & vbCrLf & " , Sum(Quant+Price) as Quant "
        sql = sql & vbCrLf & " from conti"

        sql = sql & vbCrLf & " where IdProgetto=  " & Id_Progetto
        sql = sql & vbCrLf & " GROUP BY IdProgetto "

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd1.EOF Then
            If Not IsNt(rrcd1.Fields("Revisions").Value) Then RevisionsOk = False
            If IsNt(rrcd1.Fields("Quant").Value) Then StruttAnni = True
        End If

        rrcd1.Close()

        ' The sum covers Budget_2_1 and the _1_2 to _2_6 columns but not Budget_1_1; it is
        ' non-null when at least one row has all eleven filled, and then both RevisionsOk and
        ' ApprovedInit are cleared.
        sql = " Select "
        sql = sql & vbCrLf & " Sum(Budget_1_2+Budget_1_3+Budget_1_4+Budget_1_5+Budget_1_6+Budget_2_1+Budget_2_2+Budget_2_3+Budget_2_4+Budget_2_5+Budget_2_6) as BudgetDet"
        sql = sql & vbCrLf & " from " & Nome_tabella & ""
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            If Not IsNt(rrcd1.Fields("BudgetDet").Value) Then
                RevisionsOk = False
                ApprovedInit = False
            End If
        End If
        rrcd1.Close()
        ' Drops budget rows that carry nothing: approved, the five revised totals and all twelve
        ' period budgets equal zero. A row with NULL in any of these columns is kept, because NULL
        ' = 0 is not true.
        Tbloutput1 = "delete  from [" & Nome_tabella & "]"
        Tbloutput1 = Tbloutput1 & " where "
        Tbloutput1 = Tbloutput1 & "  budgetapproved = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised1 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised2 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised3 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised4 = 0  "
        Tbloutput1 = Tbloutput1 & " and  budgetrevised5 = 0  "

        Tbloutput1 = Tbloutput1 & " and budget_1_1 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_1 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_2 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_2 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_3 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_3 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_4 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_4 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_5 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_5 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_1_6 = 0  "
        Tbloutput1 = Tbloutput1 & " and budget_2_6 = 0  "
        EseguiSqlComm(Tbloutput1)

        ' Normalises NULLs in the staging table so the copied Conti rows get 0 rather than NULL
        ' for type, price and quantity.
        cn.Execute("UPDATE TempConti" & NomePc & "  SET IDTipoConto=0 where IDTipoConto is null")

        sql = "UPDATE TempConti" & NomePc & " SET Price = 0 where Price is null"
        EseguiSqlComm(sql)

        sql = "UPDATE TempConti" & NomePc & " SET Quant = 0 where Quant is null"
        EseguiSqlComm(sql)

        ' The staging table is opened by name alone, so every row in it is processed.
        tblinput1 = "TempConti" & NomePc
        rrcd0.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF Then GoTo EndAggiorna

        ' MoveLast comes before RecordCount so the count covers all rows; MoveFirst later rewinds
        ' for the loop.
        rrcd0.MoveLast()

        Passo_attuale = 0
        ' Passi turns from a count into the per-record increment: with Maximum 100 and 4 rows, the
        ' bar starts at 25 and each row adds 25, reaching 100 on the last; a single row shows 50
        ' and then jumps to Maximum.
        Passi = rrcd0.RecordCount
        If Passi = 1 Then
            ProgressBar1.Value = 50
        Else
            ProgressBar1.Value = ProgressBar1.Maximum / Passi
            Passi = ProgressBar1.Maximum / Passi
        End If

        rrcd0.MoveFirst()
        ' From here on any runtime error shows its message and Resume Next continues with the
        ' following statement, so one bad row does not stop the loop but may leave a partly copied
        ' record.
        On Error GoTo L7

        dataInit = Now
        C_Sede = Id_SedeGlobale
        ' Makes sure the Seleziona column exists before the loop reads and writes it.
        EseguiSqlComm("alter table conti add Seleziona bit not null default '0'")
        While rrcd0.EOF = False
            TblOutput = "select * from Conti where idprogetto = " & Id_Progetto

            ' With an idconto the query narrows to that account; a match holding both idconto and
            ' IdAutonumber jumps to L1 to be overwritten, otherwise L0 appends a new row. Without
            ' an idconto, the project's rows are opened only to serve as the target of AddNew.
            If Not IsNt(rrcd0.Fields("idconto").Value) Then
                TblOutput = TblOutput & " and idconto=" & rrcd0.Fields("idconto").Value
                rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then GoTo L0
                If IsNt(rrcd1.Fields("idconto").Value) Then GoTo L0
                If IsNt(rrcd1.Fields("IdAutonumber").Value) Then GoTo L0
                GoTo L1
            Else
                rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            End If
L0:
            ' Only new rows get idsede; updated rows keep the sede they already had.
            rrcd1.AddNew()

            rrcd1.Fields("idsede").Value = Id_SedeGlobale

L1:
            rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
            rrcd1.Fields("IdTitolo").Value = rrcd0.Fields("IdTitolo").Value
            rrcd1.Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
            rrcd1.Fields("Quant").Value = rrcd0.Fields("Quant").Value
            rrcd1.Fields("Price").Value = rrcd0.Fields("Price").Value
            If RevisionsOk And Not StruttAnni Then
            End If

            rrcd1.Fields("idprogetto").Value = Id_Progetto
            rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppoCoge").Value

            rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
            rrcd1.Fields("category").Value = rrcd0.Fields("category").Value

            ' For this one project id, number is zero-padded to SConto_lungo() digits: with a
            ' length of 5, the value 42 becomes 00042.
            If Id_Progetto = 10000001 Then
                Dim NumberMask As String = ""
                For i = 0 To SConto_lungo() - 1
                    NumberMask = NumberMask & "0"
                Next


                rrcd1.Fields("number").Value = Format(rrcd0.Fields("number").Value, NumberMask)
            Else
                rrcd1.Fields("number").Value = rrcd0.Fields("number").Value
            End If

            ' The second assignment overwrites the first, so descrizione ends up equal to
            ' nomeconto.
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            ' Seleziona is set to 0 only when empty, so an existing selection on an updated row is
            ' kept.
            If IsNt(rrcd1.Fields("Seleziona").Value) Then rrcd1.Fields("Seleziona").Value = 0
            If Not IsNt(rrcd0.Fields("idgruppocogeold").Value) Then
            End If

            ' numeroconto and contoreport both take the staging contoreport value.
            rrcd1.Fields("numeroconto").Value = rrcd0.Fields("contoreport").Value
            rrcd1.Fields("contoreport").Value = rrcd0.Fields("contoreport").Value
            rrcd1.Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
            rrcd1.Fields("Quant").Value = rrcd0.Fields("Quant").Value
            rrcd1.Fields("Price").Value = rrcd0.Fields("Price").Value
            rrcd1.Fields("Revisions").Value = rrcd0.Fields("Revisions").Value
            rrcd1.Fields("FirstBudget").Value = rrcd0.Fields("FirstBudget").Value
            rrcd1.Update()
            ' If Update left the record in edit mode, CancelUpdate discards the pending edit,
            ' since ADO raises an error when Close is called with an edit pending.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' Advances the bar and clamps at Maximum, because the rounded increment can overshoot.
            If Passi <> 1 Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If

            rrcd0.MoveNext()
        End While


        ' Repairs NULL types in this project's Conti rows after the copy, then re-runs the column
        ' check before GiveIdConto.
        cn.Execute("UPDATE Conti  SET IDTipoConto=0 where IDTipoConto is null AND (IdProgetto = " & Id_Progetto & ")")
        EseguiSqlComm("alter table conti add Seleziona bit not null default '0'")

        GiveIdConto()
        Close_rrcd()

        ' Collects each distinct non-zero accounting group of the project; the same rrcd1 is then
        ' walked by the loop below.
        sql = " Select idgruppocoge from conti where idprogetto = " & Id_Progetto & " and not (idgruppocoge =0 or idgruppocoge is null) group by idgruppocoge"
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveLast()
                Passo_attuale = 0
                ProgressBar1.Value = 0

                Passi = rrcd1.RecordCount
                If Passi = 1 Then
                    ProgressBar1.Value = 50
                Else
                    ProgressBar1.Value = ProgressBar1.Maximum / Passi
                    Passi = ProgressBar1.Maximum / Passi
                End If

                .MoveFirst()
            End If
        End With

        With rrcd1
            Do While Not .EOF
                ' Both updates filter on idgruppocoge alone, so matching rows of every project get
                ' the group's mastro and idgruppi. Single quotes in the F_IdGruppi result are
                ' doubled to keep the string literal valid.
                sql = "update conti set idmastro = " & F_Mastro(.Fields("IdGruppoCoge").Value)
                sql = sql & vbCrLf & " where idgruppocoge = " & .Fields("IdGruppoCoge").Value

                EseguiSqlComm(sql)
                sql = "update conti set idgruppi = '" & Replace(F_IdGruppi(.Fields("IdGruppoCoge").Value), "'", "''")
                sql = sql & vbCrLf & "' where idgruppocoge = " & .Fields("IdGruppoCoge").Value

                EseguiSqlComm(sql)

                If Passi <> 1 Then
                    Passo_attuale = Passo_attuale + Passi
                    If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                    ProgressBar1.Value = Passo_attuale
                Else
                    ProgressBar1.Value = ProgressBar1.Maximum
                End If


                .MoveNext()
            Loop
            ' If the group query returned no rows the loop is skipped, and the recordset is still
            ' closed here.
            .Close()
        End With

        ' The table name and report currency are read again before the budget pass, and rows in
        ' another currency are removed again.
        Nome_tabella = F_TabBudget(Id_Progetto)

        Dim IdValutaReport As Double = F_ValutaReport(Id_Progetto)
        TblInput = "delete from " & Nome_tabella & " where not idvaluta = " & IdValutaReport


        cn.Execute(TblInput)

        ' Loads accounts of mastro 3 and 4, but the loop skips every row whose Idmastro is not 4,
        ' so mastro 3 rows only advance the progress bar.
        sql = "Select * from Conti  where "
        sql = sql & vbCrLf & "  (IdProgetto = " & Id_Progetto & "  and IdMastro = 3 )"
        sql = sql & vbCrLf & "  or (IdProgetto = " & Id_Progetto & "  and IdMastro =  4) "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then GoTo EndAggiorna


        Passo_attuale = 0
        ProgressBar1.Value = 0

        ' RecordCount is read here without a MoveLast first.
        Passi = rrcd1.RecordCount
        If Passi = 1 Then
            ProgressBar1.Value = 50
        Else
            ProgressBar1.Value = ProgressBar1.Maximum / Passi
            Passi = ProgressBar1.Maximum / Passi
        End If


        rrcd1.MoveFirst()

        While rrcd1.EOF = False

            ' A row missing any of these keys jumps to nextRecord, which still steps the bar and
            ' moves on.
            If IsNt(rrcd1.Fields("contoreport").Value) Then GoTo nextRecord

            If IsNt(rrcd1.Fields("IdTitolo").Value) Then GoTo nextRecord

            If IsNt(rrcd1.Fields("idconto").Value) Then GoTo nextRecord


            If IsNt(rrcd1.Fields("nomeconto").Value) Then GoTo nextRecord

            If Not rrcd1.Fields("Idmastro").Value = 4 Then GoTo nextRecord

            ' One budget row per account and currency is expected; rrcd5 is matched on idconto and
            ' IdValuta.
            Tbloutput1 = "Select * from " & Nome_tabella & " where idconto =" & rrcd1.Fields("idconto").Value

            Tbloutput1 = Tbloutput1 & " and idValuta = " & IdValuta

            rrcd5.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A new budget row starts with every expense, revision and budget column at 0, so the
            ' Revisions sum below adds numbers rather than NULLs.
            If rrcd5.EOF Then

                rrcd5.AddNew()

                rrcd5.Fields("Expenses_1_1").Value = 0
                rrcd5.Fields("Expenses_2_1").Value = 0
                rrcd5.Fields("Expenses_1_2").Value = 0
                rrcd5.Fields("Expenses_2_2").Value = 0
                rrcd5.Fields("Expenses_1_3").Value = 0
                rrcd5.Fields("Expenses_2_3").Value = 0
                rrcd5.Fields("Expenses_1_4").Value = 0
                rrcd5.Fields("Expenses_2_4").Value = 0
                rrcd5.Fields("Expenses_1_5").Value = 0
                rrcd5.Fields("Expenses_2_5").Value = 0
                rrcd5.Fields("Expenses_1_6").Value = 0
                rrcd5.Fields("Expenses_2_6").Value = 0

                rrcd5.Fields("euroexpenses_1_1").Value = 0
                rrcd5.Fields("euroexpenses_2_1").Value = 0
                rrcd5.Fields("euroexpenses_1_2").Value = 0
                rrcd5.Fields("euroexpenses_2_2").Value = 0
                rrcd5.Fields("euroexpenses_1_3").Value = 0
                rrcd5.Fields("euroexpenses_2_3").Value = 0
                rrcd5.Fields("euroexpenses_1_4").Value = 0
                rrcd5.Fields("euroexpenses_2_4").Value = 0
                rrcd5.Fields("euroexpenses_1_5").Value = 0
                rrcd5.Fields("euroexpenses_2_5").Value = 0
                rrcd5.Fields("euroexpenses_1_6").Value = 0
                rrcd5.Fields("euroexpenses_2_6").Value = 0

                rrcd5.Fields("Revision1").Value = 0
                rrcd5.Fields("Revision2").Value = 0
                rrcd5.Fields("Revision3").Value = 0
                rrcd5.Fields("Revision4").Value = 0
                rrcd5.Fields("Revision5").Value = 0

                rrcd5.Fields("BudgetRevised1").Value = 0
                rrcd5.Fields("BudgetRevised2").Value = 0
                rrcd5.Fields("BudgetRevised3").Value = 0
                rrcd5.Fields("BudgetRevised4").Value = 0
                rrcd5.Fields("BudgetRevised5").Value = 0

                rrcd5.Fields("Budget_1_1").Value = 0
                rrcd5.Fields("Budget_2_1").Value = 0
                rrcd5.Fields("Budget_1_2").Value = 0
                rrcd5.Fields("Budget_2_2").Value = 0
                rrcd5.Fields("Budget_1_3").Value = 0
                rrcd5.Fields("Budget_2_3").Value = 0
                rrcd5.Fields("Budget_1_4").Value = 0
                rrcd5.Fields("Budget_2_4").Value = 0
                rrcd5.Fields("Budget_1_5").Value = 0
                rrcd5.Fields("Budget_2_5").Value = 0
                rrcd5.Fields("Budget_1_6").Value = 0
                rrcd5.Fields("Budget_2_6").Value = 0
                rrcd5.Fields("PContribution").Value = 0
                rrcd5.Fields("O_Contribution").Value = 0
                rrcd5.Fields("BudgetApproved").Value = 0
                rrcd5.Fields("BudgetProposal").Value = 0
                rrcd5.Fields("QuotaOng").Value = 0
                rrcd5.Fields("QuotaAltri").Value = 0
                rrcd5.Fields("QuotaTerzi").Value = 0

            Else
                ' An existing row keeps its amounts; only the identifying fields below are
                ' refreshed.
                rrcd5.MoveFirst()
            End If


            ' The id column stores the project id.
            rrcd5.Fields("IdValuta").Value = IdValuta
            rrcd5.Fields("id").Value = Id_Progetto
            rrcd5.Fields("idconto").Value = rrcd1.Fields("idconto").Value
            rrcd5.Fields("nomeconto").Value = rrcd1.Fields("nomeconto").Value

            rrcd5.Fields("numeroconto").Value = Trim(rrcd1.Fields("numeroconto").Value)
            rrcd5.Fields("contoreport").Value = Trim(rrcd1.Fields("contoreport").Value)

            rrcd5.Fields("IdTipoConto").Value = rrcd1.Fields("IdTipoConto").Value

            ' Saves the budget row before its values are copied back to the account.
            rrcd5.Update()
            ' Revisions in Conti becomes Revision1 through Revision5 added together: revisions of
            ' 100, 50, 0, 0 and -20 give 130.
            rrcd1.Fields("Revisions").Value = rrcd5.Fields("Revision1").Value
            rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision2").Value
            rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision3").Value
            rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision4").Value
            rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision5").Value
            If RevisionsOk And Not StruttAnni Then
            End If

            ' When the currency id equals 1001, FirstBudget takes BudgetApproved; for any other
            ' currency it takes BudgetProposal.
            If IdValuta = 1001 Then
                rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetApproved").Value
            Else

                rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetProposal").Value
            End If
            rrcd1.Update()
            ' rrcd5 is closed so the next account can reopen it with a new query.
            rrcd5.Update()
            rrcd5.Close()
nextRecord:
            If Passi <> 1 Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd1.MoveNext()
        End While

        ' Counts the whole budget table and sets the bar's starting step; no loop follows, so
        ' rrcd5 is still open on reaching EndAggiorna. On an empty table Passi keeps the increment
        ' from the previous phase.
        Tbloutput1 = "select * from " & F_TabBudget(Id_Progetto)
        rrcd5.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        If Not rrcd5.EOF Then
            rrcd5.MoveLast()
            ProgressBar1.Value = 0

            Passi = rrcd5.RecordCount
        End If
        If Passi = 1 Then
            ProgressBar1.Value = 50
        Else
            ProgressBar1.Value = ProgressBar1.Maximum / Passi
            Passi = ProgressBar1.Maximum / Passi
        End If


' Reached directly when the staging table or the mastro query is empty, and at the end of the
' normal path; Close_rrcd runs before returning.
EndAggiorna:
        Close_rrcd()
        Exit Sub
' Error handler: shows the error text and resumes at the statement after the one that failed.
L7:

        MsgBox(Err.Description)
        Resume Next
    End Sub


End Class
