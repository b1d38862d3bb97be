' Recomputes the yearly forecast rows of table PrevisionaleAnno by building SQL in the shared sql
' variable and running it on the shared connection cn. Every statement is limited to one
' IdProposta when IsNt returns false for C_Progetto, and otherwise runs over the whole table.
' UpdateBudgetPrevRemoved rebuilds Budget in a fixed order of overwrite-then-subtract steps, then
' treats IdRisorsa 7 rows separately. Ripara_PrevisionaleRapido and Empty_PrevisionaleRapido run
' AmendNullPrev between the ReLoadSpeso, forecast, Update_PrecedentiProgetto and Update_Successivi
' stages, then delete all-zero IdRisorsa 1 rows. ControlloFinaleBudget stores in BudgetDif the gap
' between the accounts' budget and the summed forecast.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Each statement reads the values that the statements before it left behind, so their order
    ''' carries the result. Within one UPDATE, the subqueries see the table as it was before that
    ''' statement began, not rows already changed by it.
    ''' </summary>
    Public Sub UpdateBudgetPrevRemoved(ByVal C_Progetto As Double)

        ' If a statement fails, Resume Next in the handler goes on with the line after it, so the
        ' later steps still run on whatever the earlier ones left.
        On Error GoTo Errore
        sql = "UPDATE PrevisionaleAnno set Budget = 0"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        cn.Execute(sql)


        ' This is the starting Budget for every row: the Precedente amount plus the twelve monthly
        ' Spese columns.
        sql = "UPDATE PrevisionaleAnno set Budget = (Precedente+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12)"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        On Error GoTo Errore
        cn.Execute(sql)

        On Error GoTo Errore
        ' The account total from conti (FirstBudget + Revisions) replaces Budget only on the row
        ' that has both the lowest IdRisorsa and the highest idsedecompetenza for its account and
        ' year. IdRisorsa 7 is excluded because step 88 gives it its own value.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql = sql & vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "               FROM  conti C        "
        sql = sql & vbCrLf & "               where "
        sql = sql & vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = "
        sql = sql & vbCrLf & "              (Select Min(idrisorsa) as idrisorsa from PrevisionaleAnno AS P1 "
        sql = sql & vbCrLf & "              WHERE (Idconto=PrevisionaleAnno.Idconto)"
        sql = sql & vbCrLf & "              AND (ANNO=PrevisionaleAnno.ANNO)"
        sql = sql & vbCrLf & "      ))"
        sql = sql & vbCrLf & " AND ((idsedecompetenza ="
        sql = sql & vbCrLf & "              (SELECT MAX(idsedecompetenza) AS sede"
        sql = sql & vbCrLf & "              FROM   PrevisionaleAnno AS P"
        sql = sql & vbCrLf & "               WHERE (ANNO = previsionaleanno.anno) AND (IdConto = previsionaleanno.idconto))))"
        sql = sql & vbCrLf & " and NOT (IdRisorsa =7)"

        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno set Successivo =0"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        cn.Execute(sql)

        ' This subtracts from each row the summed Budget of rows with the same year, account and
        ' sede and a higher IdRisorsa. Example: rows 2 (1000) and 5 (300) become 700 and 300. Row
        ' 5 has no higher rows, so its subquery is NULL, the WHERE excludes it and it keeps 300.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET BUDGET= BUDGET"
        sql = sql & vbCrLf & "  - "
        sql = sql & vbCrLf & "   (SELECT SUM(Budget) AS Budget   FROM   PrevisionaleAnno AS P"
        sql = sql & vbCrLf & "        WHERE (ANNO = previsionaleanno.anno)"
        sql = sql & vbCrLf & "        AND (IdConto = previsionaleanno.idconto) "
        sql = sql & vbCrLf & "        AND (IdRisorsa > previsionaleanno.IdRisorsa) "
        sql = sql & vbCrLf & "        AND (idsedecompetenza = previsionaleanno.idsedecompetenza)"
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "      (NOT ("
        sql = sql & vbCrLf & "          (SELECT SUM(Budget) AS Budget  FROM   dbo.PrevisionaleAnno AS P"
        sql = sql & vbCrLf & "                  WHERE (ANNO = previsionaleanno.anno) "
        sql = sql & vbCrLf & "                  AND (IdConto = previsionaleanno.idconto) "
        sql = sql & vbCrLf & "                  AND (idsedecompetenza = previsionaleanno.idsedecompetenza)"
        sql = sql & vbCrLf & "                  AND (IdRisorsa > previsionaleanno.IdRisorsa) "
        sql = sql & vbCrLf & "          ) "
        sql = sql & vbCrLf & "     IS NULL))"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        cn.Execute(sql)

        ' Only on the highest-sede rows of an account and year, this subtracts the Budget of all
        ' other sedi. The IS NULL guard leaves rows alone when no other sede exists, because
        ' subtracting NULL would otherwise blank Budget.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET BUDGET= BUDGET"
        sql = sql & vbCrLf & "  - "
        sql = sql & vbCrLf & "   (SELECT SUM(Budget) AS Budget   FROM   PrevisionaleAnno AS P"
        sql = sql & vbCrLf & "        WHERE (ANNO = previsionaleanno.anno)"
        sql = sql & vbCrLf & "        AND (IdConto = previsionaleanno.idconto) "
        sql = sql & vbCrLf & "        AND (NOT (idsedecompetenza = previsionaleanno.idsedecompetenza))"
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "  (idsedecompetenza ="
        sql = sql & vbCrLf & "           (SELECT MAX(idsedecompetenza) AS ID FROM PrevisionaleAnno AS P2"
        sql = sql & vbCrLf & "                  WHERE (ANNO = Previsionaleanno.anno) "
        sql = sql & vbCrLf & "                  AND (IdConto = Previsionaleanno.idconto))"
        sql = sql & vbCrLf & "              )"
        sql = sql & vbCrLf & " AND (NOT ("
        sql = sql & vbCrLf & "          (SELECT SUM(Budget) AS Budget  FROM   dbo.PrevisionaleAnno AS P"
        sql = sql & vbCrLf & "                  WHERE (ANNO = previsionaleanno.anno) "
        sql = sql & vbCrLf & "                  AND (IdConto = previsionaleanno.idconto) "
        sql = sql & vbCrLf & "                  AND (NOT (idsedecompetenza = previsionaleanno.idsedecompetenza))"
        sql = sql & vbCrLf & "          ) "
        sql = sql & vbCrLf & "     IS NULL))"

        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        cn.Execute(sql)


        ' IdRisorsa 7 rows get the full account total from conti. This overwrites whatever steps
        ' 12 to 62 gave them. Their step-12 values have still already been subtracted from lower
        ' IdRisorsa rows in step 41.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql = sql & vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "               FROM  conti C        "
        sql = sql & vbCrLf & "               where "
        sql = sql & vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = 7)"

        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        cn.Execute(sql)

        ' SPESED holds the part of the account total that is not yet spent. Example: Budget 5000,
        ' SpeseP 1000 and months summing 2500 give 1500.
        sql = "UPDATE PrevisionaleAnno set SPESED = "
        sql = sql & vbCrLf & " BUDGET -(SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12)"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = 7)"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        cn.Execute(sql)

        ' For IdRisorsa 7, sede 1, every year before the project's last IdRisorsa 7 year gets a
        ' Budget equal to its own twelve months of spending.
        sql = "UPDATE PrevisionaleAnno set Budget = "
        sql = sql & vbCrLf & "  (Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12)"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = 7)"
        sql = sql & vbCrLf & " AND (idsedecompetenza =1)"
        sql = sql & vbCrLf & " AND Anno < (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND NOT (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) IS NULL"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        cn.Execute(sql)

        ' The last year must run after step 104 and before step 144. Here it keeps the account
        ' total minus SpeseP. Example: 5000 - 1000 = 4000.
        sql = "UPDATE PrevisionaleAnno set Budget = "
        sql = sql & vbCrLf & "  (Budget-SpeseP)"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = 7)"
        sql = sql & vbCrLf & " AND (idsedecompetenza =1)"
        sql = sql & vbCrLf & " AND Anno = (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) "
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " AND NOT (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) IS NULL"

        cn.Execute(sql)
        ' SPESED is cleared only on the same last-year, sede 1, IdRisorsa 7 row.
        sql = "UPDATE PrevisionaleAnno set SPESED = 0"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = 7)"
        sql = sql & vbCrLf & " AND (idsedecompetenza =1)"
        sql = sql & vbCrLf & " AND Anno = (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7        "

        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) "
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " AND NOT (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) IS NULL"
        cn.Execute(sql)


        ' The remaining Budget of the last year is put into December (Spese12), using the value
        ' step 117 left.
        sql = "UPDATE PrevisionaleAnno set Spese12 = Budget"
        sql = sql & vbCrLf & " WHERE (previsionaleanno.idrisorsa = 7)"
        sql = sql & vbCrLf & " AND (idsedecompetenza =1)"

        sql = sql & vbCrLf & " AND Anno = (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7 "

        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) "
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " AND NOT (Select max(anno) from previsionaleanno PP where IdProposta=Previsionaleanno.IdProposta and idrisorsa =7"
        If Not (IsNt(C_Progetto)) Then sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        sql = sql & vbCrLf & " ) IS NULL "

        cn.Execute(sql)

        Exit Sub
' A failed statement is skipped silently. Unlike the other routines, nothing is logged here.
Errore:
        Resume Next

    End Sub


    ''' <summary>
    ''' PCHiusi is passed only to UpdatePrevCloseP and Update_Successivi. NomeContabilità defaults
    ''' to "Partitadoppia" before any stage runs.
    ''' </summary>
    Public Sub Ripara_PrevisionaleRapido(ByVal C_Progetto As Double, ByVal PCHiusi As Boolean)
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        On Error GoTo Errore
        ' AmendNullPrev runs before each stage and once more before the delete, so every stage
        ' starts from the rows the previous one left.
        AmendNullPrev(C_Progetto)
        ReLoadSpeso(C_Progetto)
        AmendNullPrev(C_Progetto)
        UpdatePrevCloseP(C_Progetto, PCHiusi)
        AmendNullPrev(C_Progetto)
        Update_PrecedentiProgetto(C_Progetto)
        AmendNullPrev(C_Progetto)
        Update_Successivi(C_Progetto, PCHiusi)
        AmendNullPrev(C_Progetto)
        ' This deletes IdRisorsa 1 rows whose Budget, SpeseP, SpeseD, Precedente and Successivo
        ' are zero and whose mese and Spese columns are zero for all twelve months. Month 1 is
        ' written literally and the loop adds months 2 to 12.
        sql = "delete from Previsionaleanno where"
        sql = sql & vbCrLf & "  idrisorsa = 1"
        sql = sql & vbCrLf & " and BUDGET =0"
        sql = sql & vbCrLf & " and mese1 =0"
        sql = sql & vbCrLf & " and Spese1 =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " AND Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        For i = 2 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next i

        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_Progetto

        cn.Execute(sql)
        Exit Sub

Errore:

        ' An error, including one passed up from a called stage, logs the current contents of sql
        ' through SalvaInTxtComando. Resume Next then continues with the next stage.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' This follows the same sequence as Ripara_PrevisionaleRapido, but uses UpdatePrevEqSpent
    ''' instead of UpdatePrevCloseP and always passes False to Update_Successivi.
    ''' </summary>
    Public Sub Empty_PrevisionaleRapido(ByVal C_Progetto As Double)
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        On Error GoTo Errore
        AmendNullPrev(C_Progetto)
        ReLoadSpeso(C_Progetto)
        AmendNullPrev(C_Progetto)
        UpdatePrevEqSpent(C_Progetto)
        AmendNullPrev(C_Progetto)
        Update_PrecedentiProgetto(C_Progetto)
        AmendNullPrev(C_Progetto)
        Update_Successivi(C_Progetto, False)

        AmendNullPrev(C_Progetto)
        sql = "delete from Previsionaleanno where"
        sql = sql & vbCrLf & "  idrisorsa = 1"
        sql = sql & vbCrLf & " and BUDGET =0"
        sql = sql & vbCrLf & " and mese1 =0"
        sql = sql & vbCrLf & " and Spese1 =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " AND Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        For i = 2 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"
        Next i

        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_Progetto

        cn.Execute(sql)
        Exit Sub

Errore:

        ' The text in sql is logged before execution resumes, so a failed step leaves a record of
        ' the last built statement.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' AmendNullPrev runs before any error handler is set, so an error raised there goes to the
    ''' caller.
    ''' </summary>
    Public Sub ControlloFinaleBudget(ByVal C_Progetto As Double)
        AmendNullPrev(C_Progetto)

        ' Under Resume Next, the ALTER TABLE fails harmlessly once the three columns already
        ' exist, so the routine can be called again and again.
        On Error Resume Next
        sql = "ALTER TABLE PrevisionaleAnno ADD"
        sql = sql & vbCrLf & " BudgetTot numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", BudgetOr numeric(19, 2) NULL"
        sql = sql & vbCrLf & ", BudgetDif numeric(19, 2) NULL"
        cn.Execute(sql)


        On Error GoTo Errore
        ' BudgetOr receives the account total from conti. If the account has no conti rows, the
        ' sum is NULL, and step 289 turns it into 0.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET BudgetOr = "
        sql = sql & vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql = sql & vbCrLf & "               FROM  conti C        "
        sql = sql & vbCrLf & "               where "
        sql = sql & vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"

        If Not (IsNt(C_Progetto)) Then
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' BudgetTot sums Budget for the same account and year over the whole table. The subquery
        ' is not limited to IdProposta, even when only one project's rows are updated.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET BudgetTot = "
        sql = sql & vbCrLf & "              (SELECT  Sum(Budget) As Successivo"
        sql = sql & vbCrLf & "               FROM  PrevisionaleAnno C        "
        sql = sql & vbCrLf & "               where  (Idconto=PrevisionaleAnno.Idconto)"
        sql = sql & vbCrLf & "               AND (Anno=PrevisionaleAnno.Anno))"
        If Not (IsNt(C_Progetto)) Then
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        ' NULLs are zeroed before step 297, so the subtraction never yields NULL from a missing
        ' total.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET  BudgetTot =0 where BudgetTot is null"
        If Not (IsNt(C_Progetto)) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET  BudgetOr =0 where BudgetOr is null"
        If Not (IsNt(C_Progetto)) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Example: FirstBudget 1000 + Revisions 200 gives BudgetOr 1200. Year rows with budgets
        ' 700 and 400 give BudgetTot 1100, so BudgetDif is 100. Zero means the forecast matches
        ' the accounts.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET BudgetDif = BudgetOr-BudgetTot"
        If Not (IsNt(C_Progetto)) Then
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        Exit Sub
Errore:

        ' The failing statement is logged, and the remaining checks still run.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


End Module
