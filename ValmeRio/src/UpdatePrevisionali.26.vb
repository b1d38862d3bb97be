' Recomputes the yearly forecast rows in PrevisionaleAnno for one project, using ADODB through the
' shared connection cn and the shared sql string. Update_PrecedentiProgetto finds the project's
' first and last forecast year and walks the years in ascending order, so each year's Precedente
' becomes the carried total of the year before (Precedente plus the twelve monthly amounts). It
' then derives Successivo as what is left of Budget. UpdatePrevEqSpent overwrites the forecast
' columns of each row of the project with the matching spent columns and recomputes SpeseD as the
' unspent budget. Both subs update progress labels on Avvio_Previsionali when IsLd reports it
' loaded. Both log a failing statement's text through SalvaInTxtComando and carry on with the next
' one.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Rebuilds the carried-forward amounts of one project. The statements run in this order:
    ''' reset, first-year zero, year-by-year carry, resource 7 carry, NULL cleanup, then the
    ''' remainder.
    ''' </summary>
    Public Sub Update_PrecedentiProgetto(ByVal C_progetto As Double)
        ' Returns before touching the UI or the database when IsNt is true for the project id.
        If IsNt(C_progetto) Then Exit Sub
        On Error GoTo errorHandler
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Amend Expenditure reported from previous Year "

            Avvio_Previsionali.Refresh()
        End If
        If IsNt(C_progetto) Then Exit Sub

        On Error GoTo errorHandler
        Dim Anno1 As Integer
        Dim RR As ADODB.Recordset
        RR = rrcd1
        ' Anno1 starts at the current year. Min over no rows still returns one row holding NULL,
        ' so the EOF branch is not taken and Anno1 keeps the current year.
        Anno1 = Year(Today)
        sql = "Select Min(Anno) as anno from Previsionaleanno "
        sql = sql & vbCrLf & "  where idproposta = " & C_progetto
        RR.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF Then
            RR.Close()
            Exit Sub
        Else
            If Not IsDBNull(RR!anno.Value) Then Anno1 = RR!anno.Value
        End If
        RR.Close()
        RR = Nothing

        Dim Anno2 As Integer
        Dim RR1 As ADODB.Recordset
        RR1 = rrcd1
        ' Anno2 falls back to the current year the same way. With no rows for the project, Anno1
        ' and Anno2 are equal and the carry loop below does not run.
        Anno2 = Year(Today)
        sql = "Select Max(Anno) as anno from Previsionaleanno "
        sql = sql & vbCrLf & "  where idproposta = " & C_progetto
        RR1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not IsDBNull(RR1!anno.Value) Then Anno2 = RR1!anno.Value

        RR1.Close()
        RR1 = Nothing


        Dim Anno As Integer
        ' Zeroes Successivo on resource 1 rows whose year equals the year of the project's
        ' IdDateProroga. Progetti is correlated on id = idproposta.
        sql = "UPDATE PrevisionaleAnno set Successivo = 0"
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "
        If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        cn.Execute(sql)

        ' The first forecast year has no earlier year to carry from, so its resource 1 rows start
        ' with Precedente 0.
        sql = "UPDATE PrevisionaleAnno set Precedente = 0"
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "
        sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        sql = sql & vbCrLf & " and ANNO = " & Anno1
        cn.Execute(sql)

        ' Years must go in ascending order because each year reads the Precedente written for the
        ' year before in the previous pass. With rows for Y, Y+1 and Y+2, the pass for Y+1 runs
        ' first and Y+2 then sees that updated value.
        For Anno = Anno1 + 1 To Anno2
            ' Carries the previous year's total for the same conto, resource and sede. The NOT ...
            ' IS NULL guard leaves Precedente untouched when no matching previous-year row exists,
            ' instead of writing NULL over it.
            sql = "UPDATE PrevisionaleAnno set Precedente ="
            sql = sql & vbCrLf & " (Select "
            sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
            sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (Anno =PrevisionaleAnno.anno-1)"
            sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
            sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
            sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE NOT  (Select "
            sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
            sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
            sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
            sql = sql & vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
            sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
            sql = sql & vbCrLf & " ) IS NULL"
            sql = sql & vbCrLf & " AND ( IdRisorsa = 1) "
            sql = sql & vbCrLf & " and ANNO =" & Anno
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
            cn.Execute(sql)

            ' For sede > 1 rows whose conto has no sede 1 row in the same year, takes the previous
            ' year's total summed over every sede. This overwrites the first statement's value.
            ' Example: last year sede 1 = 100 and sede 2 = 50; this year only sede 2 exists, so 50
            ' from above becomes 150.
            sql = "UPDATE PrevisionaleAnno set Precedente ="
            sql = sql & vbCrLf & " (Select "
            sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
            sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (Anno =PrevisionaleAnno.anno-1)"
            sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
            sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE NOT  (Select "
            sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
            sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
            sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
            sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
            sql = sql & vbCrLf & " ) IS NULL"
            sql = sql & vbCrLf & " AND ( IdRisorsa = 1) "
            sql = sql & vbCrLf & " and ANNO =" & Anno
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
            sql = sql & vbCrLf & " and NOT EXISTS (Select  idsedecompetenza   from Previsionaleanno pp"
            sql = sql & vbCrLf & "                where idconto = previsionaleanno.idconto  "
            sql = sql & vbCrLf & "                AND Anno = previsionaleanno.Anno "
            sql = sql & vbCrLf & "                AND IdProposta = previsionaleanno.IdProposta "
            sql = sql & vbCrLf & "                AND IdRisorsa = previsionaleanno.IdRisorsa "
            sql = sql & vbCrLf & "                AND IdSedecompetenza = 1  "
            sql = sql & vbCrLf & "                  ) "
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
            cn.Execute(sql)

            ' Mirror case: a sede 1 row with no sede > 1 row in the same year gets the previous
            ' year's total across all sedi of that conto.
            sql = "UPDATE PrevisionaleAnno set Precedente ="
            sql = sql & vbCrLf & " (Select "
            sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
            sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (Anno =PrevisionaleAnno.anno-1)"
            sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
            sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE NOT  (Select "
            sql = sql & vbCrLf & " SUM(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
            sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
            sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
            sql = sql & vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
            sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
            sql = sql & vbCrLf & " ) IS NULL"
            sql = sql & vbCrLf & " AND ( IdRisorsa = 1) "
            sql = sql & vbCrLf & " and ANNO =" & Anno
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza= 1 "
            sql = sql & vbCrLf & " and NOT EXISTS (Select  idsedecompetenza   from Previsionaleanno pp"
            sql = sql & vbCrLf & "                where idconto = previsionaleanno.idconto  "
            sql = sql & vbCrLf & "                AND Anno = previsionaleanno.Anno "
            sql = sql & vbCrLf & "                AND IdProposta = previsionaleanno.IdProposta "
            sql = sql & vbCrLf & "                AND IdRisorsa = previsionaleanno.IdRisorsa "
            sql = sql & vbCrLf & "                AND IdSedecompetenza > 1  "
            sql = sql & vbCrLf & "                  ) "
            sql = sql & vbCrLf & " and IdProposta=" & C_progetto
            cn.Execute(sql)
        Next
        ' Resource 7 rows after the first year take the sum of the previous year's Successivo on
        ' resource 7, sede 1 rows. This reads Successivo as stored before the final statement
        ' recomputes it. It reads Successivo rather than Precedente, so one statement covers every
        ' year and no year loop is needed.
        sql = "UPDATE PrevisionaleAnno set Precedente ="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " SUM(Successivo) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Where   ( IdRisorsa = 7)"
        sql = sql & vbCrLf & "AND NOT  (Select "
        sql = sql & vbCrLf & " SUM(Successivo) As Pian "
        sql = sql & vbCrLf & " FROM PrevisionaleAnno P"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Anno = PrevisionaleAnno.anno-1)"
        sql = sql & vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
        sql = sql & vbCrLf & " and ( IdRisorsa = 7)"
        sql = sql & vbCrLf & " and ( idsedecompetenza = 1)"
        sql = sql & vbCrLf & " and ( IdProposta = PrevisionaleAnno.IdProposta)"
        sql = sql & vbCrLf & " ) IS NULL"
        sql = sql & vbCrLf & " and ANNO >" & Anno1
        sql = sql & vbCrLf & " and IdProposta=" & C_progetto
        cn.Execute(sql)

        ' Any Precedente still NULL (nothing was carried into it) becomes 0. In SQL a single NULL
        ' operand would make the Successivo arithmetic below NULL.
        sql = "UPDATE PrevisionaleAnno Set Precedente=0 where Precedente is NULL "
        sql = sql & vbCrLf & " AND IdProposta=" & C_progetto
        cn.Execute(sql)

        ' Successivo is the budget not yet covered, for every row of the project, so the zero
        ' written at the start is replaced here too. Example: Budget 1000, Precedente 300, months
        ' summing to 450 gives 250.
        sql = "UPDATE PrevisionaleAnno set Successivo ="
        sql = sql & vbCrLf & " Budget-(Precedente+Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12)  "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " IdProposta=" & C_progetto
        cn.Execute(sql)
        Exit Sub

' Logs the statement that failed, then Resume Next continues with the line after it, so the later
' updates still run.
errorHandler:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Makes the forecast equal to actual spending for one project. It copies Spese1..Spese12 into
    ''' Mese1..Mese12 and SpeseP into Precedente, moves SpeseD into Successivo, and recomputes
    ''' SpeseD from Budget.
    ''' </summary>
    Public Sub UpdatePrevEqSpent(ByVal C_progetto As Double)
        On Error GoTo errorHandler
        If IsNt(C_progetto) Then Exit Sub
        Dim Anno As Integer
        Dim Data_esercizio As Date
        Dim wherePRj As String
        ' Progress text is shown only when the Avvio_Previsionali form is loaded.
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label5.Text = "Update closed periods ..... "

            Avvio_Previsionali.Label6.Text = "Save preview equal to espenditures for closed periods"

            Avvio_Previsionali.Refresh()
        End If
        Anno = Year(Id_DataEsercizio)
        Data_esercizio = Id_DataBilancio

        ' Every statement below appends this condition, so each one touches only the rows of this
        ' project.
        wherePRj = vbCrLf & "  IdProposta=" & C_progetto

        ' SpeseD must not be NULL before it is copied into Successivo, so a missing value becomes
        ' 0 first.
        sql = "UPDATE PrevisionaleAnno Set SpeseD=0 where Spesed IS NULL  "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)


        ' Each month gets its own statement, all with the same project filter.
        sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)


        ' The carried amount is set to the spent carried amount SpeseP.
        sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        ' Must run before the SpeseD recalculation below. Successivo receives SpeseD as it was on
        ' entry (0 if it was NULL), not the newly computed remainder.
        sql = "UPDATE PrevisionaleAnno Set Successivo=SpeseD "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        ' SpeseD becomes the unspent budget. Example: Budget 1000, SpeseP 200, monthly Spese
        ' summing to 500 gives 300. If any operand is NULL the result is NULL.
        sql = "UPDATE PrevisionaleAnno Set SpeseD=Budget - (SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12)  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & wherePRj
        cn.Execute(sql)

        Exit Sub
' Same handling as above: the failing statement is saved and execution resumes at the next line.
errorHandler:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
