' Rebuilds the monthly spending columns Spese1 to Spese12 of PrevisionaleAnno from the ledger
' table named by NomeContabilità, for one proposal or for all of them. Each statement is a
' correlated UPDATE that sums DareRendiconto minus AvereRendiconto for the row's account, year and
' month, skipping accounts listed in ContiForfait. Loco entries go to rows whose site is the
' project's own site above 1, and non-Loco entries go to site-1 rows. Unfiltered sums then
' overwrite rows whose account and year have no counterpart on the other side, and December sums
' also drop transactions that touch the closing account. Every statement reuses the shared sql
' string and connection cn, and the error handler logs sql and carries on.
Imports ADODB

Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_Progetto is matched against PrevisionaleAnno.idProposta; when IsNt(C_Progetto) is true no
    ''' idProposta filter is added, so every resource-1 and resource-7 row is recomputed. The final
    ''' Budget statement ignores C_Progetto.
    ''' </summary>
    Public Sub ReLoadSpeso(ByVal C_Progetto As Double)

        ' aggiorna il previsionale anno eliminando dagli spese le riconrepensazioni e il reintegro previdenziale

        On Error GoTo errExit

        Dim yy As Integer = Year(Today)
        Dim rs As ADODB.Recordset

        rs = rrcd1
        sql = "Select Min(Year(IdDateStart)) as anno from Progetti "
        If IsNt(C_Progetto) Then
            sql += vbCrLf & "  where id > 10000001"
        Else
            sql += vbCrLf & "  where id = " & C_Progetto

        End If
        rs.Open(sql, cn, 3, 3)
        If Not rs.EOF Then
            If Not IsDBNull(rs.Fields.Item("anno").Value) Then yy = rs.Fields.Item("anno").Value
        End If
        rs.Close()
        rs = Nothing

        Dim dd As Integer
        dd = Year(Today)
        rs = rrcd1
        sql = "Select Max( Year(IdDateProroga)) as anno from Progetti "
        If IsNt(C_Progetto) Then
            sql += vbCrLf & "  where id > 10000001"
        Else
            sql += vbCrLf & "  where id = " & C_Progetto
        End If
        rs.Open(sql, cn, 3, 3)
        If Not rs.EOF Then
            If dd > (rs.Fields.Item("anno").Value) Then dd = rs.Fields.Item("anno").Value
        End If
        rs.Close()
        rs = Nothing


        Dim mm As Integer = 0

        ' First phase, months 1 to 11 only: December gets its own statement below because it also
        ' excludes closing transactions. Resource-1 rows at a site other than 1 receive only
        ' entries flagged Loco = 1.
        For mm = 1 To 11

            ' The progress label and repaint on Avvio_Previsionali happen only when IsLd reports
            ' that form, so the routine also runs without it.
            If IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH Loco " & mm
                Avvio_Previsionali.Refresh()
            End If

            sql = "UPDATE PrevisionaleAnno"
            ' The target column name is built from mm, so mm = 3 writes "SET Spese3"; mm must stay
            ' within the existing Spese1 to Spese12 columns. When no ledger line matches, SUM
            ' yields NULL and the cell becomes NULL rather than 0.
            sql += vbCrLf & "    SET Spese" & mm & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            ' Unqualified IDConto and DataTransazione resolve to the ledger alias PP. Example:
            ' lines with Dare 100 / Avere 30 and Dare 0 / Avere 20 in the same month give 100 - 30
            ' + 0 - 20 = 50.
            sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            ' A ledger line with Loco NULL fails this test, and also fails NOT (PP.Loco = 1) in
            ' the HQ phase, so such lines appear only in the unfiltered phases.
            sql += vbCrLf & "      AND (PP.Loco = 1)"
            sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql += vbCrLf & "      AND (MONTH(DataTransazione) =" & mm & ")"
            ' Any account present in ContiForfait is left out whole, whatever its amounts.
            sql += vbCrLf & "      AND NOT  Exists"
            sql += vbCrLf & "          (SELECT     IDconto"
            sql += vbCrLf & "              FROM        ContiForfait AS CF"
            sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql += vbCrLf & "  AND PP.Loco = 1"
            sql += vbCrLf & " )"
            sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            ' Only rows whose competence site equals the site of their own proposal in Progetti
            ' are touched. A proposal with no Progetti row gives NULL here, so its rows are
            ' skipped.
            sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
            sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
            ' Appended after the WHERE clause, so it narrows the update to one proposal and never
            ' widens it.
            If Not IsNt(C_Progetto) Then
                sql += vbCrLf & "  AND  idProposta = " & C_Progetto
            End If
            ' A failing statement jumps to errExit, which logs it and resumes with the next line.
            ' The remaining months still run, and the failed month keeps its previous values.
            cn.Execute(sql)

        Next mm
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If


        ' December for the same rows as the first loop. In addition, it excludes every ledger line
        ' of a transaction that has any line on the closing account.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf & "      AND PP.Loco = 1"
        sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql += vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql += vbCrLf & "      AND NOT  Exists"
        sql += vbCrLf & "          (SELECT     IDconto"
        sql += vbCrLf & "              FROM        ContiForfait AS CF"
        sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        '      si esclude anche il reintegro previdenziale
        sql += vbCrLf & "  AND  (NOT EXISTS"
        ' The transaction is identified by NumeroTransazione together with idsede. Example: if
        ' transaction 55 at site 2 has one line on the closing account, all its lines on every
        ' account are dropped from this sum, while transaction 55 at site 3 still counts.
        sql += vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf & "          and ("
        ' Id_contoChiusuraE() is called once per statement, and its value is written into the SQL
        ' text as a literal.
        sql += vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & " )))  "
        sql += vbCrLf & " )"
        sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        '   tutti gli altri 

        mm = 1
        ' Second phase, months 1 to 11: site-1 rows receive only lines not flagged Loco = 1, with
        ' no check against the proposal's own site.
        Do While mm < 12

            If IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH HQ " & mm
                Avvio_Previsionali.Refresh()
            End If

            sql = "UPDATE PrevisionaleAnno"
            sql += vbCrLf & "    SET Spese" & mm & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql += vbCrLf & "      AND NOT (PP.Loco = 1)"
            sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql += vbCrLf & "      AND (MONTH(DataTransazione) =" & mm & ")"
            sql += vbCrLf & "      AND NOT  Exists"
            sql += vbCrLf & "          (SELECT     IDconto"
            sql += vbCrLf & "              FROM        ContiForfait AS CF"
            sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql += vbCrLf & " )"

            sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            ' Site 1 is matched literally here, unlike the first phase, which compares against the
            ' project's site.
            sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "

            If Not IsNt(C_Progetto) Then
                sql += vbCrLf & "  AND  idProposta = " & C_Progetto
            End If
            cn.Execute(sql)

            mm += 1

        Loop
        If IsLd("Avvio_Previsionali") Then

            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If

        ' December for site-1 rows, non-Loco only, with the same closing-transaction exclusion as
        ' above.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf & "      AND NOT PP.Loco = 1"
        sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql += vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql += vbCrLf & "      AND NOT  Exists"
        sql += vbCrLf & "          (SELECT     IDconto"
        sql += vbCrLf & "              FROM        ContiForfait AS CF"
        sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        '      si esclude anche il reintegro previdenziale
        sql += vbCrLf & "  AND  (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf & "          and ("
        sql += vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & " )))  "
        sql += vbCrLf & " )"

        sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "

        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)


        ' Third phase, months 1 to 11. It runs two unfiltered updates that overwrite the values
        ' from the first two phases for rows with no counterpart on the other side. Such a row
        ' then holds Loco and non-Loco lines together.
        mm = 1
        Do While mm < 12

            If IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH Loco " & mm
                Avvio_Previsionali.Refresh()
            End If

            sql = "UPDATE PrevisionaleAnno"
            sql += vbCrLf & "    SET Spese" & mm & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql += vbCrLf & "      AND (MONTH(DataTransazione) =" & mm & ")"
            sql += vbCrLf & "      AND NOT  Exists"
            sql += vbCrLf & "          (SELECT     IDconto"
            sql += vbCrLf & "              FROM        ContiForfait AS CF"
            sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"

            sql += vbCrLf & " )"

            sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
            ' The counterpart test looks for any PrevisionaleAnno row with the same account and
            ' year at site 1. It is not limited to the same proposal or resource, so a site-1 row
            ' of another proposal is enough to keep the Loco-only figure.
            sql += vbCrLf & " and NOT EXISTS (Select  idsedecompetenza   from Previsionaleanno pp"
            ' Inside this subquery the alias pp is the inner PrevisionaleAnno, so unqualified
            ' idconto, Anno and IdSedecompetenza refer to it and not to the ledger alias of the
            ' SET clause.
            sql += vbCrLf & "                 where idconto = previsionaleanno.idconto  "
            sql += vbCrLf & "                 AND Anno = previsionaleanno.Anno  "
            sql += vbCrLf & "                 AND IdSedecompetenza = 1  "
            sql += vbCrLf & "                ) "
            If Not IsNt(C_Progetto) Then
                sql += vbCrLf & "  AND  idProposta = " & C_Progetto
            End If
            cn.Execute(sql)

            ' Mirror of the previous statement: site-1 rows get every line of the month when no
            ' row at a site above 1 exists for the same account and year.
            sql = "UPDATE PrevisionaleAnno"
            sql += vbCrLf & "    SET Spese" & mm & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql += vbCrLf & "      AND (MONTH(DataTransazione) =" & mm & ")"
            sql += vbCrLf & "      AND NOT  Exists"
            sql += vbCrLf & "          (SELECT     IDconto"
            sql += vbCrLf & "              FROM        ContiForfait AS CF"
            sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql += vbCrLf & " )"

            sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "
            sql += vbCrLf & " and NOT EXISTS (Select  idsedecompetenza   from Previsionaleanno pp"
            sql += vbCrLf & "                  where idconto = previsionaleanno.idconto  "
            sql += vbCrLf & "                  AND Anno = previsionaleanno.Anno  "
            sql += vbCrLf & "                  AND IdSedecompetenza > 1  "
            sql += vbCrLf & "                  ) "
            If Not IsNt(C_Progetto) Then
                sql += vbCrLf & "  AND  idProposta = " & C_Progetto
            End If
            cn.Execute(sql)

            ' mm stops at 11 here as in the other loops, and the December statements below cover
            ' month 12.
            mm += 1

        Loop
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If


        ' Reapplies the Loco-only December sum to rows at their project's own site above 1. This
        ' is the December counterpart of the first loop and runs before the unfiltered December
        ' overwrite, as the monthly phases do.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf & "      AND PP.Loco = 1"
        sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql += vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql += vbCrLf & "      AND NOT  Exists"
        sql += vbCrLf & "          (SELECT     IDconto"
        sql += vbCrLf & "              FROM        ContiForfait AS CF"
        sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        '      si esclude anche il reintegro previdenziale
        sql += vbCrLf & "  AND  (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf & "          and ("
        sql += vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & " )))  "
        sql += vbCrLf & " )"

        sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "

        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)


        ' Unfiltered December for sites above 1 without a site-1 counterpart, with closing
        ' transactions excluded. It overwrites the value written just above for those rows.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf & "    SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql += vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql += vbCrLf & "      AND NOT  Exists"
        sql += vbCrLf & "          (SELECT     IDconto"
        sql += vbCrLf & "              FROM        ContiForfait AS CF"
        sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        '      si esclude anche il reintegro previdenziale
        sql += vbCrLf & "  AND  (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf & "          and ("
        sql += vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & " )))  "
        sql += vbCrLf & " )"

        sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
        sql += vbCrLf & " and NOT EXISTS (Select  idsedecompetenza   from Previsionaleanno pp"
        sql += vbCrLf & "                where idconto = previsionaleanno.idconto  "
        sql += vbCrLf & "                AND Anno = previsionaleanno.Anno  "
        sql += vbCrLf & "                AND IdSedecompetenza = 1  "
        sql += vbCrLf & "                                               ) "

        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)


        ' Unfiltered December for site-1 rows without any counterpart above site 1, overwriting
        ' the non-Loco December figure from the HQ phase.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf & "    SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql += vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql += vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql += vbCrLf & "      AND NOT  Exists"
        sql += vbCrLf & "          (SELECT     IDconto"
        sql += vbCrLf & "              FROM        ContiForfait AS CF"
        sql += vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        '      si esclude anche il reintegro previdenziale
        sql += vbCrLf & "  AND  (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf & "          and ("
        sql += vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & " )))  "
        sql += vbCrLf & " )"

        sql += vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql += vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "
        sql += vbCrLf & " and NOT EXISTS (Select  idsedecompetenza   from Previsionaleanno pp"
        sql += vbCrLf & "                 where idconto = previsionaleanno.idconto  "
        sql += vbCrLf & "                 AND Anno = previsionaleanno.Anno  "
        sql += vbCrLf & "                 AND IdSedecompetenza > 1  "
        sql += vbCrLf & "                                               ) "
        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        ' Resource-7 rows receive the whole year in Spese12. There is no month filter, no Loco
        ' filter and no ContiForfait exclusion, so every month's lines for the account land in the
        ' December column, except lines from closing transactions.
        sql = "UPDATE PrevisionaleAnno"
        sql += vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql += vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql += vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql += vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql += vbCrLf & "  AND  (NOT EXISTS"
        sql += vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql += vbCrLf & "          and ("
        sql += vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        ' The fourth parenthesis closes the SET subquery, so the resource-7 WHERE below applies to
        ' the UPDATE itself.
        sql += vbCrLf & " ))))  "
        '      si esclude anche il reintegro previdenziale
        sql += vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        ' Runs for every PrevisionaleAnno row regardless of C_Progetto, turning NULL budgets into
        ' 0; the Spese columns keep their NULLs.
        sql = "Update previsionaleanno Set Budget =0    WHERE Budget IS NULL "
        cn.Execute(sql)

        Exit Sub
errExit:
        ' Receives any runtime error from the routine, including a NULL year when Max returns
        ' nothing. It passes the current sql text to SalvaInTxtComando, and Resume Next then
        ' continues with the statement after the failing one, so the remaining updates still run.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
