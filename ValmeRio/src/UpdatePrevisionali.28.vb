' Recomputes the derived columns of PrevisionaleAnno rows with a fixed sequence of SQL UPDATE
' statements, which are built one at a time in the shared sql variable and passed to cn.Execute.
' SpeseP and Precedente carry forward the Spese and Mese totals of earlier years, and SpeseD,
' Successivo and OverSpent are then computed from them. The order matters: carried totals and
' their NULL cleanup must run before the subtractions that read them. When C_progetto passes the
' IsNt test, most statements cover the whole table; otherwise they are limited to that IdProposta.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' The IdProposta filter is appended only when IsNt(C_progetto) is false, and C_progetto is
    ''' concatenated straight into the SQL text.
    ''' </summary>
    Public Sub ReLoad_SpesePrecedenti(ByVal C_progetto As Double)
        ' Any runtime error jumps to Errore, which logs the statement and then continues with the
        ' next step.
        On Error GoTo Errore

        ' SpeseP is cleared first for resource 1 because the next UPDATE skips rows that have no
        ' earlier year, and those rows must end at 0, not at an old value.
        sql = "UPDATE PrevisionaleAnno set SpeseP =0"

        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        ' The correlated subquery adds Spese1..Spese12 over every earlier Anno with the same
        ' idconto, IdRisorsa and idsedecompetenza. For example, two earlier rows totalling 400 and
        ' 250 give SpeseP 650.
        sql = "UPDATE PrevisionaleAnno set SpeseP ="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM( Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "

        ' SUM over no rows yields NULL, so this guard updates only rows that have carried data.
        sql = sql & vbCrLf & " AND NOT  (Select "
        sql = sql & vbCrLf & " SUM( Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " ) IS NULL"

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        'Riporto i suoi valori precedenti dei suoi corrispettivi progetti

        sql = "UPDATE PrevisionaleAnno set SpeseP ="
        ' Resource 7 rows take their carried total from earlier resource 7 rows with
        ' idsedecompetenza 1, whatever their own idsedecompetenza is. Unlike resource 1, they are
        ' not zeroed first.
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM(Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " Where   ( IdRisorsa = 7)"

        sql = sql & vbCrLf & "AND NOT  (Select "
        sql = sql & vbCrLf & " SUM(Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " ) IS NULL"

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        ' This has no IdProposta filter, so it clears NULLs table-wide. Without it, the additions
        ' below would yield NULL because NULL plus a number is NULL.
        sql = "UPDATE PrevisionaleAnno Set SpeseP=0 where SpeseP is NULL "
        cn.Execute(sql)

        ' Example: Budget 1000, SpeseP 300 and monthly Spese summing 500 give SpeseD 200.
        sql = "UPDATE PrevisionaleAnno Set SpeseD= "
        sql = sql & vbCrLf & " (Budget-(SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12))  "
        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        ' The subquery picks the year of the project's IdDateProroga. If Progetti has no matching
        ' row, the comparison is not true and the row is left unchanged.
        sql = "UPDATE PrevisionaleAnno set SpeseD = 0"

        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"

        cn.Execute(sql)


        ' This catches rows where Budget or any Spese column was NULL in the subtraction above.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "    SET SpeseD  = 0 where SpeseD IS NULL"

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)


        sql = "UPDATE PrevisionaleAnno set Successivo = 0"

        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"

        cn.Execute(sql)


        'Previsioni Mese Precedente
        sql = "UPDATE PrevisionaleAnno set Precedente ="
        ' This mirrors the SpeseP carry-forward, but sums the planned Mese1..Mese12 columns into
        ' Precedente.
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM( Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "

        sql = sql & vbCrLf & " AND NOT  (Select "
        sql = sql & vbCrLf & " SUM( Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
        sql = sql & vbCrLf & " ) IS NULL"

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        'Riporto i suoi valori precedenti dei suoi corrispettivi progetti

        sql = "UPDATE PrevisionaleAnno set Precedente ="
        ' As with SpeseP, resource 7 sources earlier rows of resource 7 and idsedecompetenza 1
        ' only.
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM(Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " Where   ( IdRisorsa = 7)"

        sql = sql & vbCrLf & "AND NOT  (Select "
        sql = sql & vbCrLf & " SUM(Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno < PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " ) IS NULL"

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)


        ' This runs table-wide, so Precedente is never NULL when Successivo is computed next.
        sql = "UPDATE PrevisionaleAnno Set Precedente=0 where Precedente is NULL "
        cn.Execute(sql)


        'budget-(Spesato Precedente Spese effettuate)

        sql = "UPDATE PrevisionaleAnno set Successivo ="
        ' Example: Budget 1000, Precedente 200 and Mese columns summing 300 give Successivo 500.
        sql = sql & vbCrLf & " (Budget -   (Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)) "

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno set Successivo = 0"

        ' Unlike the earlier resource 1 step, this zeroes the IdDateProroga year for every
        ' resource, after the general computation.
        sql = sql & vbCrLf & " WHERE   ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"


        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        End If

        cn.Execute(sql)



        'Under OverSpent
        sql = "UPDATE PrevisionaleAnno Set OverSpent= 0"
        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " WHERE IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        ' The value is negative: Budget 1000 with SpeseP 600 and monthly Spese 500 gives 1100 >
        ' 1000, so OverSpent is -100. Rows at or under budget keep 0.
        sql = "UPDATE PrevisionaleAnno Set OverSpent= "
        sql = sql & vbCrLf & " (Budget-(SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12))  "
        sql = sql & vbCrLf & "WHERE  (Budget<(SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12))  "

        If Not IsNt(C_progetto) Then
            sql = sql & vbCrLf & " AND IdProposta=" & C_progetto
        End If

        cn.Execute(sql)

        ' Without this exit, execution would fall into the error handler and log the last
        ' statement.
        Exit Sub

Errore:

        ' The failing statement's text is handed to SalvaInTxtComando. Resume Next then resumes
        ' after the statement that raised the error, so the later updates still run.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
