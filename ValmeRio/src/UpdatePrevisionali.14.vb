' Maintains the yearly forecast table PrevisionaleAnno through the ADO connection cn, using SQL
' text built in the shared module variable sql. AmendNullPrev drops rows outside each project's
' year span and turns NULL amounts into 0. UpdatePrevCloseP overwrites the monthly forecasts of
' closed years with the recorded spending and recomputes SpeseD. Update_Precedenti fills
' Precedente with the forecast totals of earlier years. The sums used by the later two methods
' become NULL when any term is NULL, so zeroing NULLs first keeps them numeric. Every method logs
' a failing statement through SalvaInTxtComando and carries on.
Imports ADODB
Partial Module UpdatePrevisionali

  ''' <summary>
  ''' Cleans forecast rows. When IsNt(C_progetto) is false, the NULL-to-zero updates are limited to
  ''' IdProposta = C_progetto. The two deletes always run across every project.
  ''' </summary>
  Public Sub AmendNullPrev(ByVal C_progetto As Double)
    On Error GoTo ErrorHandler
    ' The status labels are updated only when the Avvio_Previsionali form is loaded. Refresh
    ' repaints the form between the long-running statements.
    If TreatForms.IsLd("Avvio_Previsionali") Then
      Avvio_Previsionali.Label6.Text = "Amend NULL values "
      Avvio_Previsionali.Refresh()
    End If
    ' Deletes rows whose year lies before the project's start year (here) or after the year of
    ' IdDateProroga (next line). If the project has no matching row, or its date is NULL, the
    ' comparison is unknown and the row is kept.
    cn.Execute("delete from previsionaleanno where Anno < (Select Year(idDateStart) from progetti where id = previsionaleanno.idproposta)")
    cn.Execute("delete from previsionaleanno where Anno > (Select Year(IdDateProroga) from progetti where id = previsionaleanno.idproposta)")

    sql = "UPDATE PrevisionaleAnno"
    sql = sql & vbCrLf & "    SET Budget = 0 where Budget IS NULL"
    If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_progetto
    cn.Execute(sql)
    ' Builds the column names Spese1..Spese12 and Mese1..Mese12 by appending the loop counter,
    ' giving two updates for each month.
    For i = 1 To 12
      sql = "UPDATE PrevisionaleAnno"
      sql = sql & vbCrLf & "    SET Spese" & i & " = 0 where Spese" & i & " IS NULL"
      If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_progetto
      cn.Execute(sql)
      sql = "UPDATE PrevisionaleAnno"
      sql = sql & vbCrLf & "    SET Mese" & i & " = 0 where Mese" & i & " IS NULL"
      If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_progetto
      cn.Execute(sql)
    Next

    sql = "UPDATE PrevisionaleAnno"
    sql = sql & vbCrLf & "    SET SpeseD = 0  WHERE SpeseD IS NULL"
    If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " AND IdProposta=" & C_progetto
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno"
    sql = sql & vbCrLf & "    SET SpeseP = 0 WHERE SpeseP IS NULL "
    If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " AND IdProposta=" & C_progetto
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno"
    sql = sql & vbCrLf & "    SET Successivo  = 0 where Successivo IS NULL"
    If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_progetto
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno"
    sql = sql & vbCrLf & "    SET Precedente  = 0 where Precedente IS NULL"
    If Not IsNt(C_progetto) Then sql = sql & vbCrLf & " and IdProposta=" & C_progetto
    cn.Execute(sql)
    Exit Sub

ErrorHandler:
    ' Resume Next continues with the statement after the one that failed, so one failing update
    ' does not stop the remaining ones.
    SalvaInTxtComando(sql)
    Resume Next
  End Sub

  ''' <summary>
  ''' Treats every year before a cutoff as closed. By default the cutoff is Year(Id_DataEsercizio);
  ''' when PChiusi is True it is the current year. All updates share the filter in And_De.
  ''' </summary>
  Public Sub UpdatePrevCloseP(ByVal C_progetto As Double, ByVal PChiusi As Boolean)
    On Error GoTo ErrorHandler

    If TreatForms.IsLd("Avvio_Previsionali") Then
      Avvio_Previsionali.Label5.Text = "Update closed periods ..... "
      Avvio_Previsionali.Label6.Text = "Save preview equal to espenditures for closed periods"
      Avvio_Previsionali.Refresh()
    End If
    Dim Id_databilancio_interna As Integer

    Dim Data_databilancio_interna As Date

    Id_databilancio_interna = Year(Id_DataEsercizio)
    If PChiusi = True Then
      Id_databilancio_interna = Year(Today)
    End If


    Data_databilancio_interna = Id_DataBilancio
    If PChiusi = True Then
      Data_databilancio_interna = DateSerial(Year(Today) - 1, 12, 31)
    End If

    Dim And_De As String

    ' With a cutoff year Y and a given project, the filter is "Anno<Y and IdProposta=C_progetto".
    ' It is appended after WHERE, or after AND in the first statement.
    And_De = "" & vbCrLf & "  Anno<" & Id_databilancio_interna
    If Not IsNt(C_progetto) Then And_De = And_De & vbCrLf & " and IdProposta=" & C_progetto

    ' scrivo le spese dichiarate

    sql = "UPDATE PrevisionaleAnno Set SpeseD=0 where Spesed IS NULL  "
    sql = sql & vbCrLf & " AND "
    sql = sql & vbCrLf & And_De
    ' SpeseD must be non-NULL before it is copied into Successivo below.
    cn.Execute(sql)


    ' For closed years the forecast for each month is replaced by the spending recorded for that
    ' month.
    sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)


    sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    ' Successivo has to take the old SpeseD before the next statement overwrites SpeseD, so these
    ' two statements must stay in this order.
    sql = "UPDATE PrevisionaleAnno Set Successivo=SpeseD "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)

    ' SpeseD becomes the remaining budget. Example: Budget 1000, SpeseP 200 and monthly spending
    ' totalling 500 give SpeseD = 1000 - 700 = 300. A single NULL term makes the result NULL.
    sql = "UPDATE PrevisionaleAnno Set SpeseD=Budget - (SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12)  "
    sql = sql & vbCrLf & " where "
    sql = sql & vbCrLf & And_De
    cn.Execute(sql)


    Exit Sub


ErrorHandler:
    SalvaInTxtComando(sql)
    Resume Next
  End Sub

  ''' <summary>
  ''' Recomputes the carried-over columns. Successivo is reset in the final year. Precedente
  ''' receives the sum of the monthly forecasts of all earlier years with the same account.
  ''' </summary>
  Public Sub Update_Precedenti(ByVal C_progetto As Double, ByVal PChiusi As Boolean)
    On Error GoTo ErrorHandler
    If TreatForms.IsLd("Avvio_Previsionali") Then
      Avvio_Previsionali.Label6.Text = "Amend Expenditure reported from previous Year "
      Avvio_Previsionali.Refresh()
    End If

    ' Clears Successivo for IdRisorsa 1 rows whose Anno equals the year of the project's
    ' IdDateProroga.
    sql = "UPDATE PrevisionaleAnno set Successivo = 0"
    sql += vbCrLf & " WHERE ( IdRisorsa = 1) "
    If Not IsNt(C_progetto) Then sql += vbCrLf & " and IdProposta=" & C_progetto
    sql += vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"

    cn.Execute(sql)

    ' The subquery adds Mese1..Mese12 over rows with a smaller Anno and the same idconto,
    ' IdRisorsa and idsedecompetenza. Unqualified columns refer to the inner alias P, and
    ' PrevisionaleAnno refers to the row being updated.
    sql = "UPDATE PrevisionaleAnno set Precedente ="
    sql += vbCrLf & " (Select "
    sql += vbCrLf & " SUM( Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno P"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
    sql += vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"

    sql += vbCrLf & " )"
    sql += vbCrLf & " WHERE ( IdRisorsa = 1) "
    ' With no earlier rows, SUM returns NULL. This guard leaves such rows unchanged instead of
    ' writing NULL into Precedente.
    sql += vbCrLf & " AND NOT  (Select "
    sql += vbCrLf & " SUM( Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno P"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
    sql += vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
    sql += vbCrLf & " ) IS NULL"

    If Not IsNt(C_progetto) Then sql += vbCrLf & " and IdProposta=" & C_progetto

    cn.Execute(sql)


    ' Writes the same total again, limited to rows where Successivo summed over earlier years with
    ' the same keys is negative.
    sql = "UPDATE PrevisionaleAnno set Precedente ="
    sql += vbCrLf & " (Select "
    sql += vbCrLf & " SUM(Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno P"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
    sql += vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"

    sql += vbCrLf & " )"
    sql += vbCrLf & " WHERE ( IdRisorsa = 1) "
    sql += vbCrLf & " AND NOT  (Select "
    sql += vbCrLf & " SUM(Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno P"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
    sql += vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
    sql += vbCrLf & " ) IS NULL"
    sql += vbCrLf & " AND (Select "
    sql += vbCrLf & " SUM( Successivo) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno PP"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = PrevisionaleAnno.IdRisorsa)"
    sql += vbCrLf & " and ( idsedecompetenza = PrevisionaleAnno.idsedecompetenza)"
    sql += vbCrLf & " ) <0"
    If Not IsNt(C_progetto) Then sql += vbCrLf & " and IdProposta=" & C_progetto

    cn.Execute(sql)

    ' Rows with IdRisorsa 7 take their total from earlier IdRisorsa 7 rows of site 1 only,
    ' whatever the row's own idsedecompetenza is.
    sql = "UPDATE PrevisionaleAnno set Precedente ="
    sql += vbCrLf & " (Select "
    sql += vbCrLf & " SUM(Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno P"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = 7)"
    sql += vbCrLf & " and ( idsedecompetenza = 1)"
    sql += vbCrLf & " )"


    sql += vbCrLf & " Where   ( IdRisorsa = 7)"

    sql += vbCrLf & "AND NOT  (Select "
    sql += vbCrLf & " SUM(Mese1+Mese2+ Mese3+ Mese4+ Mese5+ Mese6+ Mese7+ Mese8+ Mese9+ Mese10+ Mese11+ Mese12) As Pian "
    sql += vbCrLf & " FROM PrevisionaleAnno P"
    sql += vbCrLf & " where  "
    sql += vbCrLf & " (Anno < PrevisionaleAnno.anno)"
    sql += vbCrLf & " and (idconto = PrevisionaleAnno.idconto)"
    sql += vbCrLf & " and ( IdRisorsa = 7)"
    sql += vbCrLf & " and ( idsedecompetenza = 1)"
    sql += vbCrLf & " ) IS NULL"
    If Not IsNt(C_progetto) Then sql += vbCrLf & " and IdProposta=" & C_progetto

    cn.Execute(sql)

    ' Any Precedente still NULL, including rows skipped by the guards above, becomes 0 across the
    ' whole table, not only for C_progetto.
    sql = "UPDATE PrevisionaleAnno Set Precedente=0 where Precedente is NULL "
    cn.Execute(sql)
    Exit Sub


ErrorHandler:
    SalvaInTxtComando(sql)
    Resume Next
  End Sub

End Module
