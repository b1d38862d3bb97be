' Recomputes the monthly spending columns of PrevisionaleAnno from the accounting table named by
' NomeContabilità, then replaces leftover NULLs with zero. The steps run in a fixed order: local
' cash (Loco = 1) for months 1–11 and then December, for rows whose site is the project's own site
' and above 1; then the same for site 1 using entries not flagged Loco; then a yearly total into
' Spese12 for idrisorsa 7 rows; and finally the zero-fill. Progress is shown on Avvio_Previsionali
' when that form is loaded. A failing statement is logged through SalvaInTxtComando and execution
' carries on with the following line.
Imports ADODB
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' When IsNt(C_Progetto) is false, every UPDATE except the Budget one is narrowed with
    ''' idProposta = C_Progetto; otherwise each statement covers all matching PrevisionaleAnno rows.
    ''' </summary>
    Sub UpdReLoadCash(ByVal C_Progetto As Double)

        ' Paired with Resume Next under errite, a failed cn.Execute does not abort the run; the
        ' next statement or loop pass still executes.
        On Error GoTo errite

        ' Only months 1–11 are built here, because December's statement also drops transactions
        ' that touch the closing account.
        For i As Integer = 1 To 11
            If TreatForms.IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH Loco " & i
                Avvio_Previsionali.Refresh()
            End If
            sql = "UPDATE PrevisionaleAnno"
            ' The month number is spliced into the column name, so i = 3 sets Spese3; a SUM over
            ' no matching entries yields NULL, which the zero-fill loop at the end turns into 0.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND (PP.Loco = 1)"
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            ' Entries on accounts listed in ContiForfait are left out of the monthly sums.
            sql = sql & vbCrLf & "      AND NOT  Exists"
            sql = sql & vbCrLf & "          (SELECT     IDconto"
            sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
            sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql = sql & vbCrLf & "  AND PP.Loco = 1"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            ' The row's site must equal the site of the progetti record whose id is the row's
            ' idProposta, and must be above 1; site 1 rows are filled by the second pass.
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
            If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

            cn.Execute(sql)

        Next i

        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If

        ' December uses the same filters as the monthly pass, but also skips every entry whose
        ' transaction (same NumeroTransazione and idsede) contains a line on the account returned
        ' by Id_contoChiusuraE.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "      AND PP.Loco = 1"
        sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "      AND NOT  Exists"
        sql = sql & vbCrLf & "          (SELECT     IDconto"
        sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
        sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
        sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

        cn.Execute(sql)

        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Load Cash HQ "
            Avvio_Previsionali.Refresh()
        End If

        ' Second pass for rows with idsedecompetenza = 1, summing entries where Loco is not 1;
        ' under SQL comparison rules, an entry with NULL Loco matches neither this pass nor the
        ' Loco = 1 pass.
        For i As Integer = 1 To 11
            If TreatForms.IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH HQ " & i
                Avvio_Previsionali.Refresh()
            End If
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND NOT (PP.Loco = 1)"
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            sql = sql & vbCrLf & "      AND NOT  Exists"
            sql = sql & vbCrLf & "          (SELECT     IDconto"
            sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
            sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "
            If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

            cn.Execute(sql)

        Next i

        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If


        ' Overwrites Spese12 for site 1 rows with the December total, excluding the
        ' closing-account transactions as in the first pass.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "      AND NOT PP.Loco = 1"
        sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "      AND NOT  Exists"
        sql = sql & vbCrLf & "          (SELECT     IDconto"
        sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
        sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "
        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

        cn.Execute(sql)

        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Load List of budget lines Forfait - HQ"
            Avvio_Previsionali.Refresh()
        End If

        ' For idrisorsa 7 rows, Spese12 receives the whole year's total, with no month, Loco or
        ' ContiForfait filter; only the closing-account transactions are excluded, and Spese1–11
        ' are not touched here.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))))  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 7"
        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_Progetto

        cn.Execute(sql)

        ' This statement has no C_Progetto filter, so NULL budgets are set to 0 in every row of
        ' the table.
        sql = "Update previsionaleanno Set Budget =0   " &
            " WHERE Budget IS NULL "

        cn.Execute(sql)

        ' Clears the NULLs in Spese1–12 and Mese1–12, including those left by sums with no
        ' matching entries; Mese columns are not otherwise written in this method.
        For i = 1 To 12
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_Progetto

            cn.Execute(sql)

            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Mese" & i & " = 0 where Mese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_Progetto

            cn.Execute(sql)
        Next i

        Exit Sub
' Saves the SQL text that failed, then Resume Next continues after the failing line; for example,
' a failure at i = 4 in the HQ loop still lets i = 5 run.
errite:
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


End Module
