' Recomputes the yearly forecast budgets in PrevisionaleAnno from the account budgets in conti
' (FirstBudget + Revisions), then derives OverSpent for past years. Update_BudgetRapido runs a
' fixed sequence of SQL statements through the shared connection cn, building each one in the
' shared string sql. Nearly every statement is narrowed to a year window chosen by PChiusi and,
' unless IsNt(C_Progetto), to one project. Midway it calls ReLoadMissingPrev, which inserts
' resource 1 rows for budgeted accounts that lack one, so the later statements have rows to fill.
' Order matters: budgets are zeroed, empty rows are pruned, rows are refilled and split between
' the project's own site and other sites, and then checked against the account total. A failing
' statement is written out through SalvaInTxtComando and execution resumes with the next line.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' PChiusi selects the year window most statements use. When it is True, the window is the
    ''' current calendar year onward. Otherwise it is the years after the year of Id_DataBilancio.
    ''' For example, with Id_DataBilancio in year Y, rows of year Y are untouched and rows from Y+1
    ''' on are recomputed.
    ''' </summary>
    Public Sub Update_BudgetRapido(C_Progetto As Double, PChiusi As Boolean)
        ' On any error, L0 logs the failing sql and Resume Next continues after the failing line.
        ' A failed step therefore does not stop the later ones, which work on whatever the earlier
        ' steps left.
        On Error GoTo L0

        ' Progress text is shown only when that form is loaded. Refresh repaints it so the text is
        ' visible before the long-running statements block the UI thread.
        If TreatForms.IsLd("Avvio_Previsionali") Then

            Avvio_Previsionali.Label5.Text = "Load budgets ..... "
            Avvio_Previsionali.Label6.Text = "Load budgets ..... "
            Avvio_Previsionali.Refresh()

            Avvio_Previsionali.Label6.Text = "Load budgets ..... "
            Avvio_Previsionali.Refresh()
        End If

        On Error GoTo L0


        ' Every budget in the window is cleared first, so a row that receives no new value ends at
        ' 0 instead of keeping an old amount.
        sql = "UPDATE PrevisionaleAnno set budget =0"
        If PChiusi Then
            sql &= vbCrLf & " WHERE ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " WHERE ANNO >" & Year(Id_DataBilancio)
        End If

        ' When IsNt(C_Progetto) is true, the statement covers all projects. Otherwise the id is
        ' appended to the SQL text as a number.
        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & " AND IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


        ' Removes resource 1 rows, at sites other than the project's own, whose amount columns are
        ' all 0 within the window. Budget was just zeroed, so only the month, expense, Precedente
        ' and Successivo columns decide.
        sql = "delete from Previsionaleanno where"
        sql &= vbCrLf & "  idrisorsa = 1"


        If PChiusi Then
            sql &= vbCrLf & " AND (ANNO >=" & Year(Today) & ")"
        Else
            sql &= vbCrLf & " AND ANNO > " & Year(Id_DataBilancio)
        End If


        sql &= vbCrLf & " and BUDGET =0"

        sql &= vbCrLf & " and mese1 =0"
        sql &= vbCrLf & " and Spese1 =0"


        sql &= vbCrLf & " and SpeseP =0"
        sql &= vbCrLf & " and SpeseD =0"

        sql &= vbCrLf & " AND Precedente =0"
        sql &= vbCrLf & " and Successivo =0"

        For i = 2 To 12
            sql &= vbCrLf & " and mese" & i & " =0"
            sql &= vbCrLf & " and Spese" & i & " =0"
        Next

        sql &= vbCrLf & " AND NOT idsedecompetenza ="
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If


        cn.Execute(sql)

        ' Runs after the deletion, so accounts whose rows were just removed, or never existed, get
        ' a fresh resource 1 row before budgets are filled.
        ReLoadMissingPrev(C_Progetto)

        ' Own-site resource 1 rows get the account's full budget. The subquery sums FirstBudget +
        ' Revisions over the conti rows with that IdConto.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql &= vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"

        sql &= vbCrLf & " Where idsedecompetenza ="
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        sql &= vbCrLf & " AND IDRisorsa = 1"

        If PChiusi Then
            sql &= vbCrLf & " and ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " and ANNO >" & Year(Id_DataBilancio)
        End If


        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


        ' Site 1 rows take the full account budget when the project has no row for that year and
        ' account at its own site.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql &= vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"

        sql &= vbCrLf & " Where "
        sql &= vbCrLf & "     NOT Exists "
        sql &= vbCrLf & "              (SELECT IdConto From PrevisionaleAnno AS P"
        sql &= vbCrLf & "              WHERE  "
        sql &= vbCrLf & "                  idProposta = previsionaleanno.idProposta "
        sql &= vbCrLf & "                  and Anno = PrevisionaleAnno.anno "
        sql &= vbCrLf & "                  and idConto=PrevisionaleAnno.idConto"
        sql &= vbCrLf & "                  and idsedecompetenza="

        sql &= vbCrLf & "                                      (SELECT idsede From PROGETTI AS PP WHERE  Id = PrevisionaleAnno.idProposta)"

        sql &= vbCrLf & ")"

        sql &= vbCrLf & " AND IDRisorsa = 1"
        sql &= vbCrLf & " AND idsedecompetenza =1"

        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If


        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


        ' A budget left NULL becomes 0, for example when conti has no row for the account and the
        ' Sum is NULL. This statement has no year window.
        sql = "UPDATE PrevisionaleAnno"
        sql &= vbCrLf & "    SET Budget = 0 where Budget IS NULL"

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


        sql = "UPDATE PrevisionaleAnno"
        sql &= vbCrLf & "    SET Budget = 0 where Budget IS NULL"


        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If


        cn.Execute(sql)

        ' This delete is not limited to a project or to the PChiusi window. It removes rows from
        ' years before the year of Id_DataEsercizio when Budget, SpeseP, Precedente and the twelve
        ' Spese and Mese columns add up to 0.
        sql = "Delete FROM previsionaleanno "
        sql &= vbCrLf & " WHERE ANNO < " & Year(Id_DataEsercizio)

        sql &= vbCrLf & " AND     (Budget"
        sql &= vbCrLf & "+ SpeseP"
        For i = 1 To 12
            sql &= vbCrLf & "+Spese" & i
            sql &= vbCrLf & "+Mese" & i
        Next
        sql &= vbCrLf & "+Precedente"
        sql &= vbCrLf & ") =0 "
        cn.Execute(sql)


        ' Within the window, a negative Precedente forces the budget to 0.
        sql = "UPDATE PrevisionaleAnno set budget =0"
        sql &= vbCrLf & " Where "
        sql &= vbCrLf & "   Precedente < 0"
        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If


        cn.Execute(sql)


        ' Applies to site 1 rows of projects whose own site is not 1 and that also have a row at
        ' their own site for the same year and account. Their budget becomes Precedente. The first
        ' Exists always matches the row itself.
        sql = "UPDATE PrevisionaleAnno set budget =Precedente "
        sql &= vbCrLf & " Where  Exists "
        sql &= vbCrLf & "              (SELECT idConto From PrevisionaleAnno AS P"
        sql &= vbCrLf & "              WHERE  idProposta = previsionaleanno.idProposta "
        sql &= vbCrLf & "              and Anno = PrevisionaleAnno.anno "
        sql &= vbCrLf & "              and idConto=PrevisionaleAnno.idConto"
        sql &= vbCrLf & "              and idsedecompetenza=PrevisionaleAnno.idsedecompetenza)"
        sql &= vbCrLf & " AND IDRisorsa = 1"
        sql &= vbCrLf & " AND idsedecompetenza =1"

        sql &= vbCrLf & " AND  Exists "
        sql &= vbCrLf & "              (SELECT IdConto From PrevisionaleAnno AS P"
        sql &= vbCrLf & "              WHERE  "
        sql &= vbCrLf & "                  idProposta = previsionaleanno.idProposta "
        sql &= vbCrLf & "                  and Anno = PrevisionaleAnno.anno "
        sql &= vbCrLf & "                  and idConto=PrevisionaleAnno.idConto"
        sql &= vbCrLf & "                  and idsedecompetenza="
        sql &= vbCrLf & "                                      (SELECT idsede From PROGETTI AS PP WHERE  Id = P.idProposta)"
        sql &= vbCrLf & ")"
        sql &= vbCrLf & " AND NOT IDSEDECompetenza = (Select idsede from Progetti where id= PrevisionaleAnno.IdProposta)"


        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If


        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' AmendNullPrev runs here with the same project filter, between the Precedente step and
        ' the subtraction, and again right after the subtraction.
        AmendNullPrev(C_Progetto)

        ' Own-site resource 1 rows keep only the part of their budget not held elsewhere. The
        ' subquery sums Budget over rows with the same year, account and resource whose site
        ' differs from the project's site. Example: an own-site row of 100 and a site 1 row of 30
        ' leave 70.
        sql = "UPDATE PrevisionaleAnno set Budget = Budget -"
        sql &= vbCrLf & " (Select sum(Budget) from Previsionaleanno P"
        sql &= vbCrLf & " Where ANNO = PrevisionaleAnno.anno"
        sql &= vbCrLf & " AND IdConto = PrevisionaleAnno.IdConto"
        sql &= vbCrLf & " AND IdRisorsa = PrevisionaleAnno.IdRisorsa"
        sql &= vbCrLf & " AND NOT idsedecompetenza = "
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        sql &= vbCrLf & " )"


        sql &= vbCrLf & " Where idsedecompetenza ="
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"
        sql &= vbCrLf & " AND idRisorsa = 1"

        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If

        ' Skips rows where that sum is NULL, that is where no other-site rows exist, because
        ' Budget minus NULL would make the budget NULL.
        sql &= vbCrLf & " AND NOT (Select sum(Budget) from Previsionaleanno P"
        sql &= vbCrLf & " Where ANNO = PrevisionaleAnno.anno"
        sql &= vbCrLf & " AND IdConto = PrevisionaleAnno.IdConto"
        sql &= vbCrLf & " AND IdRisorsa = PrevisionaleAnno.IdRisorsa"


        sql &= vbCrLf & " AND NOT idsedecompetenza ="
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        sql &= vbCrLf & " ) IS NULL"


        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        AmendNullPrev(C_Progetto)


        ' The subtraction can go below zero, for example 100 minus 130 gives -30. Such budgets
        ' become 0.
        sql = "UPDATE PrevisionaleAnno"
        sql &= vbCrLf & "    SET Budget = 0 where Budget < 0"

        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If


        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' Other-site resource 1 rows are reset to the full account budget when the budgets of all
        ' sites for that year, account and resource do not add up to the account total. If either
        ' sum is NULL, the comparison is unknown and the row is left as it is.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql &= vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql &= vbCrLf & " Where NOT idsedecompetenza ="
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If

        sql &= vbCrLf & " AND IDRisorsa = 1"
        sql &= vbCrLf & " AND NOT ((Select sum(Budget) from Previsionaleanno P"
        sql &= vbCrLf & " Where ANNO = PrevisionaleAnno.anno"
        sql &= vbCrLf & " AND IdConto = PrevisionaleAnno.IdConto"
        sql &= vbCrLf & " AND IdRisorsa = PrevisionaleAnno.IdRisorsa"
        sql &= vbCrLf & " ) ="
        sql &= vbCrLf & "               (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql &= vbCrLf & "               )"

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' The same check for own-site rows. It runs after the previous statement, so it sees the
        ' other-site budgets that were just reset. Example: 70 + 50 against 100 first sets the
        ' other-site row to 100; 70 + 100 still differs, so the own-site row also becomes 100.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql &= vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql &= vbCrLf & " Where  idsedecompetenza ="
        sql &= vbCrLf & "              (SELECT idsede From PROGETTI AS P"
        sql &= vbCrLf & "               WHERE  Id = previsionaleanno.idProposta)"

        If PChiusi Then
            sql &= vbCrLf & " AND ANNO >=" & Year(Today)
        Else
            sql &= vbCrLf & " AND ANNO >" & Year(Id_DataBilancio)
        End If

        sql &= vbCrLf & " AND IDRisorsa = 1"
        sql &= vbCrLf & " AND NOT ((Select sum(Budget) from Previsionaleanno P"
        sql &= vbCrLf & " Where ANNO = PrevisionaleAnno.anno"
        sql &= vbCrLf & " AND IdConto = PrevisionaleAnno.IdConto"
        sql &= vbCrLf & " AND IdRisorsa = PrevisionaleAnno.IdRisorsa"
        sql &= vbCrLf & " ) ="
        sql &= vbCrLf & "               (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql &= vbCrLf & "               )"

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' Budgets still NULL become 0, in any year, before OverSpent reads them.
        sql = "UPDATE PrevisionaleAnno"
        sql &= vbCrLf & "    SET Budget = 0 where Budget IS NULL"

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


        ' Past years only. OverSpent starts from 0, then OverSpent = Precedente + Mese1..Mese12 − Budget,
        ' written only when positive. Example: Precedente 10, months 100 and budget 90 give 20.
        sql = "UPDATE PrevisionaleAnno Set OverSpent= 0"
        ' The OverSpent window differs from the budget window. It covers years before the current
        ' year when PChiusi is True, otherwise years before the year of Id_DataEsercizio.
        If PChiusi Then
            sql &= vbCrLf & " WHERE ANNO <" & Year(Today)
        Else
            sql &= vbCrLf & " WHERE ANNO <" & Year(Id_DataEsercizio)
        End If

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set OverSpent= (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) - Budget"
        If PChiusi Then
            sql &= vbCrLf & " WHERE ANNO <" & Year(Today)
        Else
            sql &= vbCrLf & " WHERE ANNO <" & Year(Id_DataEsercizio)
        End If

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        ' This condition keeps OverSpent from going negative. Rows within budget keep the 0
        ' written just before.
        sql &= vbCrLf & " AND Budget < (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)"
        cn.Execute(sql)


        ' Rows outside the past years above keep any earlier OverSpent value. Only NULLs become 0.
        sql = "UPDATE PrevisionaleAnno Set OverSpent= 0 where OverSpent is NULL"
        cn.Execute(sql)

        ' Resource 7 rows at site 1 get the full account budget in every year, with no year
        ' window.
        sql = "UPDATE PrevisionaleAnno set budget ="
        sql &= vbCrLf & "              (SELECT  Sum(C.FirstBudget + C.Revisions) As Successivo"
        sql &= vbCrLf & "               FROM  conti C        "
        sql &= vbCrLf & "               where "
        sql &= vbCrLf & "              (Idconto=PrevisionaleAnno.Idconto))"
        sql &= vbCrLf & " Where idsedecompetenza =1"
        sql &= vbCrLf & " AND IDRisorsa = 7"

        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' Keeps normal completion from falling into the error handler.
        Exit Sub
L0:

        ' Logs the failing statement text. Resume Next then continues from the line after the one
        ' that raised the error.
        SalvaInTxtComando(sql)

        Resume Next
    End Sub

    ''' <summary>
    ''' Puts back the rows that Update_BudgetRapido's clean-up leaves missing: for each year of a
    ''' project's plan, an account of the project with a budget (FirstBudget + Revisions) and no
    ''' resource 1 row gets one at the project's own site, in its report currency, amounts at 0,
    ''' so the budget statements that follow can fill it. For every project when IsNt(C_Progetto).
    ''' </summary>
    Public Sub ReLoadMissingPrev(ByVal C_Progetto As Double)
        ' Failures are handled the same way. If ExecuteNonQuery fails, the resume lands on
        ' Dispose, so the command is still disposed.
        On Error GoTo L0

        sql = "INSERT INTO PrevisionaleAnno (IdProposta, DescrizioneAttività, ANNO, IdConto, IdValuta, Tasso, IdRisorsa, idsedecompetenza)"
        sql &= vbCrLf & " SELECT Y.IdProposta, C.NomeConto, Y.Anno, C.IdConto, P.IdValutaReport, 1, 1, P.IdSede"
        ' Y holds each project and year already present in PrevisionaleAnno. Rows are added only
        ' for years the project already has, so a project with no rows gets none.
        sql &= vbCrLf & " FROM (SELECT IdProposta, Anno FROM PrevisionaleAnno GROUP BY IdProposta, Anno) AS Y"
        sql &= vbCrLf & " INNER JOIN Progetti AS P ON P.Id = Y.IdProposta"
        sql &= vbCrLf & " INNER JOIN conti AS C ON C.IdProgetto = Y.IdProposta"
        ' IsNull counts a missing part as 0, so FirstBudget 50 with Revisions NULL still
        ' qualifies. An account whose parts cancel, for example 50 and -50, is skipped.
        sql &= vbCrLf & " WHERE (IsNull(C.FirstBudget, 0) + IsNull(C.Revisions, 0)) <> 0"
        ' Any existing resource 1 row counts, whatever its site, so an account already placed at
        ' another site is not added again.
        sql &= vbCrLf & " AND NOT EXISTS (SELECT IdConto FROM PrevisionaleAnno AS A"
        sql &= vbCrLf & "     WHERE A.IdProposta = Y.IdProposta AND A.Anno = Y.Anno AND A.IdConto = C.IdConto AND A.IdRisorsa = 1)"
        ' Here the project id goes in as a command parameter rather than being concatenated into
        ' the text.
        If Not IsNt(C_Progetto) Then sql &= vbCrLf & " AND Y.IdProposta = @IdProgetto"

        ' Apri_Cs is called before the command uses cs.
        Apri_Cs()
        Dim Comando As New System.Data.SqlClient.SqlCommand(sql, cs)
        ' The parameter is added in both cases, but the text refers to it only when a project is
        ' given.
        Comando.Parameters.AddWithValue("@IdProgetto", C_Progetto)
        Comando.ExecuteNonQuery()
        Comando.Dispose()
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
