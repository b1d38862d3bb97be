' Recomputes the actual-spending columns of PrevisionaleAnno (Spese1 to Spese12, SpeseD, SpeseP)
' from the accounting table named by NomeContabilità, then derives the carry-over columns
' Precedente and Successivo from them. Each amount is a correlated subquery summing DareRendiconto
' minus AvereRendiconto for the row's account and year, with different rules for resources 1, 2, 3
' and 7 and for the Loco flag. Later statements overwrite or subtract from what earlier ones
' wrote, so the order of the blocks matters. All statements share the variables sql and i and run
' on the connection cn, and any failure is logged through the handler at L1 before execution
' continues.
Imports ADODB

Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_Progetto picks the IdProposta whose rows are updated; when IsNt reports it as unset, most
    ''' UPDATE statements drop their IdProposta filter and touch every row of the table. The DELETE
    ''' statements always filter on idproposta = C_Progetto. C_Comp is the competence site used for
    ''' the Loco = 1 passes when a project is given.
    ''' </summary>
    Sub Update_SpesoPrevSC(ByVal C_Progetto As Double, ByVal C_Comp As Integer)
        ' NomeContabilità is concatenated directly into every FROM clause below as the accounting
        ' table name, so it must be set before any statement is built.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        '---------------------
        '   Azzera le spese
        '---------------------
        On Error GoTo L1
        ' From here, a failing statement jumps to L1, which logs sql and resumes at the next line,
        ' so one bad UPDATE does not stop the later ones. Every column is first reset to 0 so that
        ' rows that no later UPDATE matches (another resource, another site) end at 0 rather than
        ' keeping stale totals.
        i = 1
        ' Runs for i = 1 to 12. The test comes after the body, so month 1 is always processed; sql
        ' is rebuilt from scratch on each pass.
        Do
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 "
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
            i = i + 1
        Loop While i <= 12

        ' SpeseD is only ever reset to 0 or has its NULLs cleared in this routine; no statement
        ' here sums a value into it.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseD = 0 "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        ''----------------------------------
        ''Aggiorna le spese della Partita Doppia
        ''----------------------------------

L2:     i = 1
        ' Months 1 to 11 only: the loop exits once i reaches 12, because December is handled after
        ' the loop with an extra rule that leaves out opening and closing entries.
        Do


            '-----------------------------------------------------
            'Aggiorna  PREVISIONALE CON LE SPESE NEL RIFERIMENTO
            '-----------------------------------------------------
            On Error GoTo L1

            ' Resource 1, entries flagged Loco = 1: the month's net spending on the row's account
            ' in the row's year. When no entry matches, SUM yields NULL, which is cleared to 0 at
            ' the end of the pass.
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND (Loco =1) "
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1"

            ' With a project, the row's site must equal C_Comp. Without one, each row is matched
            ' against the site stored for its proposal in progetti.
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = " & C_Comp & ") "
            Else
                sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta)  "
            End If

            cn.Execute(sql)


            ''----------------------------------
            ''Aggiorna le spese della Partita Doppia Sede 1, dove gli altri avevano inserito valuta Sede 2
            ''----------------------------------
            sql = "UPDATE PrevisionaleAnno"
            ' Resource 1, entries flagged Loco = 0, only on rows of site 1. This runs after the
            ' Loco = 1 pass, so on a site-1 row it replaces that result. For example, with C_Comp
            ' = 1 a row first gets its Loco = 1 sum and then the Loco = 0 sum overwrites it.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND (Loco =0) "
            sql = sql & vbCrLf & "      AND (PrevisionaleAnno.idsedecompetenza = 1) "
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
            Else
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
            End If

            cn.Execute(sql)

            '-----------------------------------------------------
            'Aggiorna  PREVISIONALE CON LE SPESE NEL RIFERIMENTO
            '-----------------------------------------------------
            sql = "UPDATE PrevisionaleAnno"
            ' Resource 7 on site 1, with no Loco condition, so entries with both flags are summed
            ' together.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND (PrevisionaleAnno.idsedecompetenza = 1) "
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 7"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
            Else
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
            End If

            cn.Execute(sql)

            ' Turns the NULLs left by subqueries that matched no entries into 0 before the next
            ' month, so the zero-row deletes and the subtractions further down see numbers.
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If

            cn.Execute(sql)

            i = i + 1

        Loop While i <= 11

L3:     On Error GoTo L1

' December for resource 1 on the proposal's own site, Loco = 1. It has the same shape as the
' monthly pass, plus the NOT EXISTS below.
L0:     sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Loco = 1) "
        sql = sql & vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "  AND (MONTH(DataTransazione) =12)"
        ' Drops every entry whose transaction, matched by NumeroTransazione and idsede, also has
        ' an entry on the opening account or on either closing account. December totals therefore
        ' leave out year-opening and year-closing postings.
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))))  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 1"

        ' Both branches append the same site condition. With a project, only the IdProposta filter
        ' is added, so C_Comp is not used for December.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) ) "
        Else
            sql = sql & vbCrLf & " AND (Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) ) "
        End If

        cn.Execute(sql)


        sql = "UPDATE PrevisionaleAnno"
        ' December, Loco = 0, site-1 rows. As in the monthly loop, this overwrites the Loco = 1
        ' result on rows that both passes match.
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Loco = 0) "
        sql = sql & vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "  AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))))  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 1"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        Else
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        End If

        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        ' December for resource 7 on site 1, with the same opening and closing exclusion and both
        ' Loco values summed.
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "  AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "          or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))))  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 7"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        Else
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        End If

        cn.Execute(sql)


L4:     sql = "UPDATE PrevisionaleAnno"
' Clears the NULLs that the three December passes left on Spese12.
L41:    sql = sql & vbCrLf & "    SET Spese12 = 0 where Spese12 IS NULL"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

L5:     ''--------------------
' SpeseP holds the spending of all years before the row's year (Year < anno) for resource 1 with
' Loco = 1. Unlike December, only the two closing accounts are excluded here, so opening entries
' of earlier years still count.
L51:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Loco = 1) "
        sql = sql & vbCrLf & "  AND  (Year(DataTransazione)<PrevisionaleAnno.anno )"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "      and ("
        sql = sql & vbCrLf & "      b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "      )))"
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 1"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            ' With a project, this pass uses C_Comp for the site; without one, it uses the
            ' proposal's site from progetti, as in the monthly loop.
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = " & C_Comp & ") "
        Else
            sql = sql & vbCrLf & " AND (Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) ) "
        End If

        cn.Execute(sql)


' The earlier-years total for Loco = 0 entries on site-1 rows; on rows that both passes match, it
' overwrites the Loco = 1 value.
L52:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Loco = 0) "
        sql = sql & vbCrLf & "  AND  (Year(DataTransazione)<PrevisionaleAnno.anno )"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "      and ("
        sql = sql & vbCrLf & "      b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "      )))"
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 1"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        Else
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        End If

        cn.Execute(sql)


' The earlier-years total for resource 7 on site 1, with no Loco filter.
L53:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND  (Year(DataTransazione)<PrevisionaleAnno.anno )"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "      and ("
        sql = sql & vbCrLf & "      b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "      or"
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "      )))"
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 7"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        Else
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        End If

        cn.Execute(sql)


' Clears the NULLs in SpeseP left by the three passes above.
L54:    sql = "UPDATE PrevisionaleAnno"
L55:    sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

' Errors in this reset are skipped without logging, unlike elsewhere, where L1 records the
' statement.
L6:     On Error Resume Next

        ' Resets SpeseD to 0 a second time, with the same filter as the reset at the top.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseD = 0 "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

' Restores logging through L1 for the rest of the routine.
L7:     On Error GoTo L1
        '--------------------------------------------------------------------------
        'Raggruppa nella Tabella PreviosionaleAnno le spese relative per i Proventi
        '--------------------------------------------------------------------------
LPro:   Dim IdContoprovento As Integer = Id_ContoProventi()
        ' IdContoprovento is read once and reused in every income statement below. The loop covers
        ' all 12 months with no December exception.
        i = 1


        Do
            ' Resource 2 rows get the month's net on their account, with no Loco or site
            ' condition. Only transactions that also post to an account whose IdMastro is 1 are
            ' counted.
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
            sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & "      AND Year(DataTransazione) =PrevisionaleAnno.anno"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            ' The EXISTS looks inside the same transaction (NumeroTransazione plus idsede) for an
            ' entry on a mastro-1 account other than IdContoprovento. Transactions whose only
            ' mastro-1 entry is on that account are therefore left out.
            sql = sql & vbCrLf & "      AND EXISTS (Select C.idmastro, P.Idconto from " & NomeContabilità & " P "
            sql = sql & vbCrLf & "                      INNER JOIN CONTI C ON C.idconto=P.idconto "
            sql = sql & vbCrLf & "                          where C.IdMastro=1 and not ( P.idconto   = " & IdContoprovento & " ) "
            sql = sql & vbCrLf & "                          and (P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede)"
            sql = sql & vbCrLf & "                  )) "
            sql = sql & vbCrLf & " WHERE Previsionaleanno.idrisorsa = 2"
            ' Accounts listed in ContiForfait are skipped entirely for resource 2, so those rows
            ' keep the 0 written at the start.
            sql = sql & vbCrLf & "  AND NOT  Exists"
            sql = sql & vbCrLf & "          (SELECT     IDconto"
            sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
            sql = sql & vbCrLf & "               WHERE      (IDconto = PrevisionaleAnno.IdConto))"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)

            sql = "UPDATE PrevisionaleAnno"
' Clears the NULLs in month i before the loop moves to the next month.
L8:         sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
            i = i + 1

        Loop Until i > 12

        '----------------------------------------
        'Aggiorna Proventi Precedenti (SpeseP)
        '----------------------------------------
L9:     sql = "UPDATE PrevisionaleAnno"
        ' The earlier-years income total for resource 2, with the same mastro-1 and ContiForfait
        ' rules as the monthly loop and no exclusion of closing entries.
        sql = sql & vbCrLf & "    SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "          WHERE (IDConto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & "          AND (Year(DataTransazione) <PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "          AND EXISTS (Select C.idmastro, P.Idconto from " & NomeContabilità & " P "
        sql = sql & vbCrLf & "                      INNER JOIN CONTI C ON C.idconto=P.idconto "
        sql = sql & vbCrLf & "                      where C.IdMastro=1 and not ( P.idconto   = " & IdContoprovento & " ) "
        sql = sql & vbCrLf & "                      and (P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede)"
        sql = sql & vbCrLf & "                      )) "
        sql = sql & vbCrLf & " WHERE Previsionaleanno.idrisorsa = 2"

        sql = sql & vbCrLf & "  AND NOT  Exists"
        sql = sql & vbCrLf & "          (SELECT     IDconto"
        sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
        sql = sql & vbCrLf & "               WHERE      (IDconto = PrevisionaleAnno.IdConto))"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' Clears the NULLs the SpeseP income update left.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

L10:

        ' A sweep over all twelve months plus SpeseD, SpeseP and Budget, so that the zero-row
        ' DELETE below, which compares with = 0, also matches rows that had NULLs.
        i = 1
        Do

            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0  where Spese" & i & " IS NULL"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)
            i = i + 1
        Loop Until i > 12

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseD = 0 where SpeseD IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        ' Budget NULLs are turned into 0 here; the resource-3 delete further down relies on this
        ' because it tests only Budget = 0.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET Budget = 0 where Budget IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


L1x:    '-------------------------------------------------------------------------
        'ELIMINO LE RIGHE A ZERO DEL PREVISIONALE
        '-------------------------------------------------------------------------

        Dim IdContoTransitorio As Integer

        ' Deletes the proposal's rows whose forecast months, spending months, SpeseD, SpeseP,
        ' Precedente and Successivo are all 0 and whose budget is 0 or NULL. A single nonzero
        ' column keeps the row.
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto

        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"

        Next
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and (Budget =0 or budget is null)"
        cn.Execute(sql)
        ' IdContoTransitorio selects the resource-3 spending: only transactions that also post to
        ' this account count for those rows.
        IdContoTransitorio = F_IdContoTransitorio()
        i = 1
        Do
            '----------------------------------------
            'Aggiorna Spese Sede di Loco
            '----------------------------------------
            sql = "UPDATE PrevisionaleAnno"
            ' Resource 3, Loco = 1: entries on the row's account whose transaction (same
            ' NumeroTransazione and idsede) also has an entry on IdContoTransitorio.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "          FROM  " & NomeContabilità & " PP"
            sql = sql & vbCrLf & "          WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "          AND (Loco = 1) "
            sql = sql & vbCrLf & "          AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "          AND (MONTH(DataTransazione) =" & i & " )"
            sql = sql & vbCrLf & "          AND  EXISTS (Select idconto from " & NomeContabilità & " P "
            sql = sql & vbCrLf & "          where ( P.idconto   = " & IdContoTransitorio & " ) and P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede"
            sql = sql & vbCrLf & " )) WHERE Previsionaleanno.IdRisorsa = 3"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = " & C_Comp & ") "
            Else
                sql = sql & vbCrLf & " AND (Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) ) "
            End If

            cn.Execute(sql)

            '----------------------------------------
            'Aggiorna Spese con Valuta Sede di Loco
            '----------------------------------------
            sql = "UPDATE PrevisionaleAnno"
            ' Resource 3, Loco = 0. With a project, this pass targets site-1 rows and the Loco = 1
            ' pass targets C_Comp, so when C_Comp is 1 the same rows are written twice and this
            ' value wins.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
            sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "  AND (Loco = 0) "
            sql = sql & vbCrLf & " AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & " AND (MONTH(DataTransazione) =" & i & " )"
            sql = sql & vbCrLf & " AND  EXISTS (Select idconto from " & NomeContabilità & " P "
            sql = sql & vbCrLf & " where ( P.idconto   = " & IdContoTransitorio & " ) and P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede"
            sql = sql & vbCrLf & " )) WHERE Previsionaleanno.IdRisorsa = 3"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
                sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
            Else
                ' Without a project, both resource-3 passes use the proposal's own site, so on
                ' every matched row the Loco = 0 sum replaces the Loco = 1 sum.
                sql = sql & vbCrLf & " AND (Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) ) "
            End If

            cn.Execute(sql)

            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If

            cn.Execute(sql)


            i = i + 1

        Loop Until i > 12


' The earlier-years total for resource 3, Loco = 1, with the same transitory-account rule.
L11:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & " AND (Loco=1) "
        sql = sql & vbCrLf & " AND (Year(DataTransazione)<PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " AND  EXISTS (Select idconto from " & NomeContabilità & " P "
        sql = sql & vbCrLf & " where ( P.idconto   = " & IdContoTransitorio & " ) and P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede"
        sql = sql & vbCrLf & " )) WHERE Previsionaleanno.IdRisorsa = 3"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = " & C_Comp & ") "
        Else
            ' Without a project, this pass covers every site other than 1 rather than the
            ' proposal's site.
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza > 1) "
        End If

        cn.Execute(sql)
' The earlier-years total for resource 3, Loco = 0; where its rows overlap the Loco = 1 pass, it
' overwrites that value.
L12:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & " AND (Loco=0) "
        sql = sql & vbCrLf & " AND (Year(DataTransazione)<PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " AND  EXISTS (Select idconto from " & NomeContabilità & " P "
        sql = sql & vbCrLf & " where ( P.idconto   = " & IdContoTransitorio & " ) and P.numerotransazione=PP.numerotransazione and P.idsede=PP.idsede"
        sql = sql & vbCrLf & " )) WHERE Previsionaleanno.IdRisorsa = 3"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " AND (PrevisionaleAnno.idsedecompetenza = 1) "
        Else
            sql = sql & vbCrLf & " AND (Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) ) "
        End If

        cn.Execute(sql)

' Clears NULLs again after the resource-3 updates.
L14:    sql = "UPDATE PrevisionaleAnno"
L15:    sql = sql & vbCrLf & "    SET SpeseD = 0 where SpeseD IS NULL"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

' Clears the NULLs the resource-3 SpeseP passes left.
L16:    sql = "UPDATE PrevisionaleAnno"
L17:    sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)
L2x:
        '----------------------------------------
        'ELIMINO LE RIGHE A ZERO DEL PREVISIONALE per l'idrisorsa 3 (PROGETTI NEL TESO)
        '----------------------------------------
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto
        ' Deletes only the proposal's resource-3 rows that are zero in every tracked column. This
        ' delete tests Budget = 0 only; NULL budgets were turned into 0 at the earlier sweep.
        sql = sql & vbCrLf & " and idrisorsa = 3"
        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"

        Next

        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and Budget =0"
        cn.Execute(sql)

        For i = 1 To 12
            '----------------------------------------
            'Aggiorna le spese con le Altre Risorse idrisorsa > 1
            '----------------------------------------
            sql = "UPDATE PrevisionaleAnno"
            ' Takes from each resource-1 row what the rows of resources above 1 carry for month i.
            ' Example: Spese3 = 500 on resource 1, with 120 on a resource-3 row and 80 on a
            ' resource-7 row for the same account, currency, site and year, becomes 500 - 200 =
            ' 300.
            sql = sql & vbCrLf & " SET Spese" & i & " = Spese" & i
            sql = sql & vbCrLf & "  - "
            ' This subquery has no IdProposta condition, so matching rows of every proposal are
            ' summed, whatever C_Progetto holds.
            sql = sql & vbCrLf & " (SELECT SUM(Spese" & i & ") AS Speso"
            sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
            sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
            sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & " IdRisorsa > 1"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE Previsionaleanno.IdRisorsa = 1"
            ' Rows with no matching higher-resource rows get a NULL sum; this guard skips them, so
            ' their value is kept instead of becoming NULL.
            sql = sql & vbCrLf & " AND NOT (SELECT SUM(Spese" & i & ") AS Speso"
            sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
            sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
            sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & " IdRisorsa > 1"
            sql = sql & vbCrLf & " ) IS NULL"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If

            cn.Execute(sql)


            sql = "UPDATE PrevisionaleAnno"
' Clears the NULLs in month i; the guard above already keeps the subtraction itself from writing
' NULL.
L18:        sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
            End If
            cn.Execute(sql)

        Next
' The same subtraction for SpeseP, with the same grouping, the same IS NULL guard and the same
' lack of an IdProposta filter.
L19:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & " SET SpeseP= SpeseP"
        sql = sql & vbCrLf & "  - "
        sql = sql & vbCrLf & " (SELECT SUM(SpeseP) AS Speso"
        sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
        sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " AND  "
        sql = sql & vbCrLf & " IdRisorsa > 1"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE Previsionaleanno.IdRisorsa = 1"
        sql = sql & vbCrLf & " AND NOT (SELECT SUM(SpeseP) AS Speso"
        sql = sql & vbCrLf & " FROM  PrevisionaleAnno P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & " AND (IDValuta = PrevisionaleAnno.idValuta) "
        sql = sql & vbCrLf & " AND (idsedecompetenza=PrevisionaleAnno.idsedecompetenza) "
        sql = sql & vbCrLf & " AND (Anno =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " AND  "
        sql = sql & vbCrLf & " IdRisorsa > 1"
        sql = sql & vbCrLf & " ) IS NULL"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

' Clears the NULLs left in SpeseP after the subtraction.
L20:    sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseP = 0 where SpeseP IS NULL"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno set SpeseP=0 where SpeseP is null"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ''--------------------------

        If Month(Today) > 5 Then
            ' Update_BudgetRapido runs after all spending columns are final. Its second argument
            ' is True from June onward (Month > 5) and False from January to May.
            Update_BudgetRapido(C_Progetto, True)
        Else
            Update_BudgetRapido(C_Progetto, False)
        End If
50:

        '-----------------------------------------------------------------------------
        ' AGGIORNA IL CAMPO PRECEDENTI E SUCCESSIVO INDICANDO QUANTO RIMANE DEL BUDGET
        '------------------------------------------------------------------------------
        Dim Esercizio As Integer = Year(F_DataEsercizio)

        ' For years before the financial year of F_DataEsercizio, each forecast month Mese1 to
        ' Mese12 is overwritten with the actual spending of that month. The twelve statements
        ' below differ only in the month number.
        sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
        sql = sql & vbCrLf & " where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' For those past years, Precedente becomes the earlier-years spending SpeseP.
        sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
        sql = sql & vbCrLf & " Where anno < " & Esercizio
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'Progetti
        sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
        ' Resource 7 rows get the same copy of actuals into Mese1 to Mese12 for every year, not
        ' only past ones.
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Precedente takes the previous year's Successivo from the row with the same project,
        ' account, resource and competence site. Rows without such a row are skipped by the IS NULL guard
        ' and keep their value. If more than one previous-year row matches, the subquery fails,
        ' and the statement is logged by the handler at L1.
        sql = "UPDATE PrevisionaleAnno set Precedente ="
        ' This statement runs before Successivo is reset and recomputed below, so it reads the
        ' previous year's Successivo as stored before this run. A second run can therefore give a
        ' different Precedente once the previous year's Successivo has changed.
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " Successivo As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " Successivo As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        ' Runs after the carry-over above, so resource 7 rows always end with Precedente equal to
        ' SpeseP, whatever the previous year held.
        sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
        sql = sql & vbCrLf & " where idrisorsa = 7"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' Successivo is zeroed first, so rows that fail the positive test below end at 0 instead
        ' of keeping an old value.
        sql = "UPDATE PrevisionaleAnno set Successivo =0"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_Progetto

        End If
        cn.Execute(sql)

        ' Successivo is set to the budget left after Precedente and the twelve months, and only
        ' when that amount is positive. Example: Budget 1000, Precedente 200, months summing to
        ' 650 gives 150; months summing to 900 gives -100, so the row keeps 0. If Precedente or
        ' any Mese is NULL the sum is NULL, the test fails and the row stays at 0.
        sql = "UPDATE PrevisionaleAnno set Successivo ="
        sql = sql & vbCrLf & " (budget - "
        sql = sql & vbCrLf & " (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)) "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (budget - "
        sql = sql & vbCrLf & " (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)) > 0"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


' A final cleanup of the proposal's rows that are zero in every tracked column, now including the
' recomputed Precedente and Successivo.
m10:    '-----------------------------------------------------------FINE MATERIALE VECCHIO USCITE IN SC
        ''-------------------------------ELIMINO LE RIGHE A ZERO DEL PREVISIONALE-------------------------------------
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto

        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"

        Next
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and Budget =0"
        ' This delete spares rows on the project's own site (from F_SedeProgetto) and on site 1;
        ' only zero rows on any other site are removed.
        sql = sql & vbCrLf & " and not idsedecompetenza =" & F_SedeProgetto(C_Progetto)
        sql = sql & vbCrLf & " and not idsedecompetenza =1"
        cn.Execute(sql)
        ''-------------------------------ELIMINO SE è PER LE SPESE NEI PROGETTI del SC DI LOCO -------------------------------------
        sql = "delete from Previsionaleanno where idproposta = " & C_Progetto

        ' Deletes zero rows on site 1 when the proposal's own site in progetti is not 1. Together
        ' with the delete above, this leaves zero rows only on the proposal's own site.
        For i = 1 To 12
            sql = sql & vbCrLf & " and mese" & i & " =0"
            sql = sql & vbCrLf & " and Spese" & i & " =0"

        Next
        sql = sql & vbCrLf & " and SpeseD =0"
        sql = sql & vbCrLf & " and SpeseP =0"
        sql = sql & vbCrLf & " and Precedente =0"
        sql = sql & vbCrLf & " and Successivo =0"
        sql = sql & vbCrLf & " and Budget =0"
        sql = sql & vbCrLf & " and idsedecompetenza =1 and not Exists (Select idsede from progetti where id = previsionaleanno.idproposta and idsede = 1)"


        cn.Execute(sql)
        ' Keeps normal completion from falling into the error handler below.
        Exit Sub
' Passes the text of the statement that failed to SalvaInTxtComando; sql still holds it because
' each statement is executed right after it is built.
L1:     SalvaInTxtComando(sql)
        ' Resumes at the statement after the one that failed, so the routine keeps going and a
        ' failed UPDATE leaves its column as the earlier steps left it.
        Resume Next

    End Sub
End Module
