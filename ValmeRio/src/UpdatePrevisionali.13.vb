' Recomputes the yearly forecast rows in PrevisionaleAnno for one project, or for every project,
' from the ledger table named by NomeContabilità. Each SpeseP is set to the net of DareRendiconto
' minus AvereRendiconto for the row's account in years before its Anno. Accounts listed in
' ContiForfait are left out, and so is any transaction that touches the account returned by
' Id_contoChiusuraE. Resource 1 rows are then adjusted in sequence: the sede 1 budgets are
' trimmed, the home-sede budgets are reduced by the other sedi, and the residual is written to
' SpeseD. Each UPDATE reads values written by the ones before it, so their order matters.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_Progetto limits every statement to that idProposta when IsNt(C_Progetto) is False.
    ''' Otherwise all projects are processed. PChiusi picks the year cutoff for the budget steps:
    ''' Year(Today) when True, and Year(Id_DataEsercizio) when False.
    ''' </summary>
    Public Sub LoadExpPrevPeriod(ByVal C_Progetto As Double, ByVal PChiusi As Boolean)


        ' Because the handler ends with Resume Next, a failing UPDATE is reported and logged, and
        ' then the remaining statements still run.
        On Error GoTo Errore_Handler

        ' The progress label is only touched when IsLd reports the Avvio_Previsionali form as
        ' loaded, so the routine can also run without that form.
        If IsLd("Avvio_Previsionali") Then
            ValmeRio.Avvio_Previsionali.Label6.Text = "Updateing Expenditure previous periods "
            ValmeRio.Avvio_Previsionali.Refresh()
        End If

        ' Step 1 covers resource 1 rows whose idsedecompetenza is the project's own sede. Their
        ' SpeseP becomes the net of the ledger lines with Loco = 1 only.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf + "SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND  PP.Loco = 1"
        ' Only strictly earlier years count. For a row with Anno 2021, lines dated 2020 and before
        ' are summed, and lines dated in 2021 are not.
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        ' Lines on accounts that appear in ContiForfait are never summed into SpeseP in any of the
        ' five statements.
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        ' A whole transaction is dropped if any of its lines, matched on NumeroTransazione and
        ' idsede together, is on the Id_contoChiusuraE account. The lines on other accounts of
        ' that transaction are dropped with it.
        sql += vbCrLf + "  AND  (NOT EXISTS"
        sql += vbCrLf + "          (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "           WHERE"
        sql += vbCrLf + "          (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + "          )))  "
        sql += vbCrLf + " )"
        sql += vbCrLf + " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf + " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + "  AND  idProposta = " & C_Progetto
        End If
        ' SUM over no lines gives NULL, and this guard repeats the subquery to skip those rows. As
        ' a result, a row with no qualifying ledger lines keeps whatever SpeseP it had before.
        sql += vbCrLf + " AND NOT (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND  PP.Loco = 1"
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "          AND  (NOT EXISTS"
        sql += vbCrLf + "          (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "           WHERE"
        sql += vbCrLf + "          (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + "          )))  "
        sql += vbCrLf + "      ) IS NULL"

        cn.Execute(sql)

        ' Step 2 covers resource 1 rows with idsedecompetenza = 1. Their SpeseP becomes the net of
        ' the lines whose Loco is not 1, with the same NULL-sum guard as step 1.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf + "SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        ' NOT PP.Loco = 1 is not true when Loco is NULL. Lines with a NULL Loco are therefore
        ' counted neither here nor in step 1, but the all-line sums of steps 3 to 5 do include
        ' them.
        sql += vbCrLf + "      AND NOT PP.Loco = 1"
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "  AND  (NOT EXISTS"
        sql += vbCrLf + "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "   WHERE"
        sql += vbCrLf + "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + " )))  "
        sql += vbCrLf + " )"
        sql += vbCrLf + " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf + " AND Previsionaleanno.idsedecompetenza = 1 "
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + "  AND  idProposta = " & C_Progetto
        End If
        sql += vbCrLf + " AND NOT (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND NOT PP.Loco = 1"
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "       AND  (NOT EXISTS"
        sql += vbCrLf + "           (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "           WHERE"
        sql += vbCrLf + "              (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + "          )))  "
        sql += vbCrLf + " ) IS NULL"


        cn.Execute(sql)

        ' Step 3 also targets sede 1 resource 1 rows, but its SET sums all lines regardless of
        ' Loco. Because it runs after step 2, it replaces step 2's value on the rows its guards
        ' select.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf + "SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "  AND  (NOT EXISTS"
        sql += vbCrLf + "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "   WHERE"
        sql += vbCrLf + "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + " )))  "
        sql += vbCrLf + " )"
        sql += vbCrLf + " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf + " AND Previsionaleanno.idsedecompetenza = 1 "
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + "  AND  idProposta = " & C_Progetto
        End If
        sql += vbCrLf + " AND NOT (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND NOT PP.Loco = 1"
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "       AND  (NOT EXISTS"
        sql += vbCrLf + "           (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "           WHERE"
        sql += vbCrLf + "              (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + "          )))  "
        sql += vbCrLf + " ) IS NULL"

        ' A row is only picked when no PrevisionaleAnno row, in any project or year, has the same
        ' account with idsedecompetenza equal to its project's sede. For a project whose sede is
        ' 1, the sede 1 row itself satisfies that match, so step 3 never touches it.
        sql += vbCrLf + "       AND  (NOT EXISTS"
        sql += vbCrLf + "              (Select idsedecompetenza FROM previsionaleanno PP"
        sql += vbCrLf + "              WHERE  idsedecompetenza = "
        sql += vbCrLf + "              (SELECT idsede From PROGETTI AS P"
        sql += vbCrLf + "               WHERE  Id = PP.idProposta)"
        sql += vbCrLf + "              and idconto = previsionaleanno.idconto)"
        sql += vbCrLf + "           )   "


        cn.Execute(sql)

        ' Step 4 mirrors step 3 for the project's own-sede rows. It overwrites step 1's Loco = 1
        ' sum with the sum over all lines.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf + "SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "  AND  (NOT EXISTS"
        sql += vbCrLf + "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "   WHERE"
        sql += vbCrLf + "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + " )))  "
        sql += vbCrLf + " )"
        sql += vbCrLf + " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf + " AND idsedecompetenza = "
        sql += vbCrLf + "              (SELECT idsede From PROGETTI AS P"
        sql += vbCrLf + "               WHERE  Id = previsionaleanno.idProposta)"
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + "  AND  idProposta = " & C_Progetto
        End If
        sql += vbCrLf + " AND NOT (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND NOT PP.Loco = 1"
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "       AND  (NOT EXISTS"
        sql += vbCrLf + "           (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "           WHERE"
        sql += vbCrLf + "              (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + "          )))  "
        sql += vbCrLf + " ) IS NULL"
        ' A row is only picked when no sede 1 row exists for the same account. Example: if the
        ' project's sede is 3 and a sede 1 row for the same account exists, the row keeps its step
        ' 1 value.
        sql += vbCrLf + "       AND  (NOT EXISTS"
        sql += vbCrLf + "              (Select idsedecompetenza FROM previsionaleanno PP"
        sql += vbCrLf + "              WHERE  idsedecompetenza = 1 "
        sql += vbCrLf + "              and idconto = previsionaleanno.idconto)"
        sql += vbCrLf + "           )   "

        cn.Execute(sql)


        ' Step 5 handles resource 7 rows of any sede, using the all-line sum. There is no IS NULL
        ' guard here, so a row without qualifying lines receives the NULL that SUM returns.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf + "SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf + "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf + "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf + "      AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql += vbCrLf + "      AND NOT  Exists"
        sql += vbCrLf + "          (SELECT     IDconto"
        sql += vbCrLf + "              FROM        ContiForfait AS CF"
        sql += vbCrLf + "               WHERE      (IDconto = PP.IdConto))"
        sql += vbCrLf + "  AND  (NOT EXISTS"
        sql += vbCrLf + "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf + "   WHERE"
        sql += vbCrLf + "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf + "          and ("
        sql += vbCrLf + "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf + " )))  "
        sql += vbCrLf + " )"
        sql += vbCrLf + " Where Previsionaleanno.idrisorsa = 7"
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' Step 6 caps sede 1 resource 1 budgets at the spending already recorded and clears SpeseD
        ' on those rows. Example: a budget of 1000 with SpeseP plus Spese1 to Spese12 totalling
        ' 800 becomes 800 with SpeseD 0. A budget below its spending is left as is.
        sql = "UPDATE PrevisionaleAnno set budget =SpeseP+Spese1+Spese2+Spese3+Spese4+Spese5+Spese6+Spese7+Spese8+Spese9+Spese10+Spese11+Spese12 "
        sql += vbCrLf + ", SpeseD=0 "
        sql += vbCrLf + " Where  Exists "
        sql += vbCrLf + "              (SELECT idConto From PrevisionaleAnno AS P"
        sql += vbCrLf + "              WHERE  idProposta = previsionaleanno.idProposta "
        sql += vbCrLf + "              and Anno = PrevisionaleAnno.anno "
        sql += vbCrLf + "              and idConto=PrevisionaleAnno.idConto"
        sql += vbCrLf + "              and idsedecompetenza=PrevisionaleAnno.idsedecompetenza)"
        sql += vbCrLf + " AND IDRisorsa = 1"
        sql += vbCrLf + " AND idsedecompetenza =1"
        sql += vbCrLf + " AND budget >=SpeseP+Spese1+Spese2+Spese3+Spese4+Spese5+Spese6+Spese7+Spese8+Spese9+Spese10+Spese11+Spese12 "
        If PChiusi Then
            ' Only years before the cutoff are changed. When PChiusi is True and the current year
            ' is Y, Anno runs up to Y - 1, and later years keep their budgets.
            sql += vbCrLf + " AND ANNO < " & Year(Today)
        Else
            sql += vbCrLf + " AND ANNO < " & Year(Id_DataEsercizio)
        End If
        ' Rows are trimmed only when the same project, year and account also has a row on the
        ' project's own sede. The row itself must be on a different sede, so projects based at
        ' sede 1 are excluded.
        sql += vbCrLf + " AND  Exists "
        sql += vbCrLf + "              (SELECT IdConto From PrevisionaleAnno AS P"
        sql += vbCrLf + "              WHERE  "
        sql += vbCrLf + "                  idProposta = previsionaleanno.idProposta "
        sql += vbCrLf + "                  and Anno = PrevisionaleAnno.anno "
        sql += vbCrLf + "                  and idConto=PrevisionaleAnno.idConto"
        sql += vbCrLf + "                  and idsedecompetenza="
        sql += vbCrLf + "                                      (SELECT idsede From PROGETTI AS PP WHERE  Id = P.idProposta)"
        sql += vbCrLf + ")"
        sql += vbCrLf + " AND NOT IDSEDECompetenza = (Select idsede from Progetti where id= PrevisionaleAnno.IdProposta)"
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' This call sits between the sede 1 trimming and the home-sede subtraction. Anything it
        ' changes is therefore visible to the two statements that follow.
        AmendNullPrev(C_Progetto)

        ' Step 7 reduces each home-sede resource 1 budget by the summed budgets of rows on other
        ' sedi that share its year, account and resource. Those rows are matched on year, account
        ' and resource only, not on project. Because step 6 runs first, a sede 1 budget trimmed
        ' from 1000 to 800 turns a home budget of 5000 into 4200 rather than 4000.
        sql = "UPDATE PrevisionaleAnno set Budget = Budget -"
        sql += vbCrLf + " (Select sum(Budget) from Previsionaleanno P"
        sql += vbCrLf + " Where ANNO = PrevisionaleAnno.anno"
        sql += vbCrLf + " AND IdConto = PrevisionaleAnno.IdConto"
        sql += vbCrLf + " AND IdRisorsa = PrevisionaleAnno.IdRisorsa"
        sql += vbCrLf + " AND  NOT idsedecompetenza = PrevisionaleAnno.idsedecompetenza"
        sql += vbCrLf + " )"
        sql += vbCrLf + " Where idsedecompetenza ="
        sql += vbCrLf + "              (SELECT idsede From PROGETTI AS P"
        sql += vbCrLf + "               WHERE  Id = previsionaleanno.idProposta)"
        sql += vbCrLf + " AND idRisorsa = 1"
        If PChiusi Then
            sql += vbCrLf + " AND ANNO < " & Year(Today)
        Else
            sql += vbCrLf + " AND ANNO < " & Year(Id_DataEsercizio)
        End If

        ' When no other-sede row matches, the sum is NULL. Without this guard, Budget minus NULL
        ' would set Budget to NULL, so the guard leaves the row's budget unchanged instead.
        sql += vbCrLf + " AND NOT (Select sum(Budget) from Previsionaleanno P"
        sql += vbCrLf + " Where ANNO = PrevisionaleAnno.anno"
        sql += vbCrLf + " AND IdConto = PrevisionaleAnno.IdConto"
        sql += vbCrLf + " AND IdRisorsa = PrevisionaleAnno.IdRisorsa"
        sql += vbCrLf + " AND  NOT idsedecompetenza = PrevisionaleAnno.idsedecompetenza"
        sql += vbCrLf + " ) IS NULL"

        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        ' Step 8 writes SpeseD as budget minus total spending for rows of every resource and sede
        ' before the cutoff. Example: a budget of 4200 with 3000 spent gives 1200. Rows trimmed in
        ' step 6 come out at 0 again.
        sql = "UPDATE PrevisionaleAnno set Spesed = Budget - (SpeseP+Spese1+Spese2+Spese3+Spese4+Spese5+Spese6+Spese7+Spese8+Spese9+Spese10+Spese11+Spese12)"
        If PChiusi Then
            sql += vbCrLf + " WHERE ANNO < " & Year(Today)
        Else
            sql += vbCrLf + " WHERE ANNO < " & Year(Id_DataEsercizio)
        End If

        If IsNt(C_Progetto) = False Then
            sql += vbCrLf + " and IdProposta=" & C_Progetto
        End If


        cn.Execute(sql)

        Exit Sub
' The message shows the error number and description. The routine then continues with the
' statement after the one that failed.
Errore_Handler:
        MsgBox(Err.Number & "  " & Err.Description & " in ", MsgBoxStyle.Critical)
        ' The sql variable still holds the text of the statement that was being built or executed
        ' when the error occurred, and that text is what gets saved.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
