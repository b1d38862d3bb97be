' Recomputes the monthly forecast columns of previsionaleanno, year by year, for one project or
' for every project above idProposta 10000001. It first finds the last forecast year. For each
' year it fills Mese1..Mese12, zeroes months outside each row's date span and recomputes
' Successivo. It then calls Update_SuccessiviOpenCY and Update_PrecedentiOpened for that year. A
' failing statement is logged and execution resumes.
Partial Module UpdatePrevisionali
    Public Sub Update_PrevisionaleRapidoCaricaMese(ByVal C_Progetto As Double, ByVal PChiusi As Boolean)
        Dim AnnoDefinitivo As Integer
        Dim AnnoNum As Integer
        Dim AnnoDefinitivoPre As Integer
        Dim a As Integer
        Dim Rs As ADODB.Recordset

        ' Progress labels are set only when TreatForms.IsLd reports the form loaded.
        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label5.Text = "Update preview current and next periods"
            Avvio_Previsionali.Label6.Text = "Update preview current  and next periods"
            Avvio_Previsionali.Refresh()
        End If

        On Error GoTo DaErrore
        AnnoDefinitivo = Year(Id_DataEsercizio)

        ' With PChiusi the range starts at the current year and the lower bound is the previous
        ' year; otherwise both come from the exercise and balance dates.
        If PChiusi = True Then
            AnnoDefinitivo = Year(Today)
        Else
            AnnoDefinitivo = Year(Id_DataEsercizio)
        End If
        If PChiusi = True Then
            AnnoDefinitivoPre = Year(Today) - 1
        Else
            AnnoDefinitivoPre = Year(Id_DataBilancio)
        End If
        ' Stays the current year when the query below yields no later year.
        AnnoNum = Year(Today)

        Rs = rrcd1
        sql = "Select Max(Anno) as anno from previsionaleanno "
        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + "  WHERE  idProposta = " & C_Progetto
        Else
            sql = sql + vbCrLf + " where idProposta > 10000001 "
        End If
        sql = sql + vbCrLf + "And Anno > " & AnnoDefinitivoPre
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = False Then
            ' A NULL maximum, meaning no matching rows, leaves AnnoNum unchanged.
            If IsDBNull(Rs!anno.Value) = False Then AnnoNum = Rs!anno.Value
        End If
        Rs.Close()
        Rs = Nothing
        ' If the maximum year found is two above AnnoDefinitivo, the loop covers three years.
        For a = AnnoDefinitivo To AnnoNum
            For i = 1 To 12
                sql = "Update previsionaleanno Set "
                ' The column name is built from i, so i = 3 sets Mese3 from PMese, only where
                ' PMese exceeds 100.
                sql = sql + vbCrLf + "Mese" & i & " =  PMese"
                sql = sql + vbCrLf + "Where SiNo =1"
                sql = sql + vbCrLf + "AND ANNO = " & a
                If IsNt(C_Progetto) = False Then
                    sql = sql + vbCrLf + "  AND  idProposta = " & C_Progetto
                End If
                sql = sql + vbCrLf + "And PMese >100"
                cn.Execute(sql)

                ' For rows ending in month i, the month takes PMesei where PMese is 100 or less.
                sql = "Update previsionaleanno Set "
                sql = sql + vbCrLf + "Mese" & i & " =  PMesei"
                sql = sql + vbCrLf + "Where SiNo =1"
                sql = sql + vbCrLf + "AND ANNO = " & AnnoNum
                sql = sql + vbCrLf + "AND Month(DataFin) = " & i
                If IsNt(C_Progetto) = False Then
                    sql = sql + vbCrLf + "  AND  idProposta = " & C_Progetto
                End If
                sql = sql + vbCrLf + "And PMese <=100"
                cn.Execute(sql)
            Next

            ' A row starting in April has Mese1 to Mese3 set to zero.
            For i = 1 To 12
                sql = "Update previsionaleanno Set "
                sql = sql + vbCrLf + "Mese" & i & " =  0"
                sql = sql + vbCrLf + "Where SiNo =1"
                sql = sql + vbCrLf + "AND  ANNO = " & AnnoDefinitivo
                sql = sql + vbCrLf + "AND (MONTH(DataIni)> " & i & ")"
                If IsNt(C_Progetto) = False Then sql = sql + vbCrLf + "  AND  idProposta = " & C_Progetto
                cn.Execute(sql)
            Next
            ' A row ending in September has Mese10 to Mese12 set to zero.
            For i = 1 To 12
                sql = "Update previsionaleanno Set "
                sql = sql + vbCrLf + "Mese" & i & " =  0"
                sql = sql + vbCrLf + "Where SiNo =1"
                sql = sql + vbCrLf + "AND ANNO = " & AnnoNum
                sql = sql + vbCrLf + "AND (MONTH(DataFin)< " & i & ")"
                If IsNt(C_Progetto) = False Then sql = sql + vbCrLf + "  AND  idProposta = " & C_Progetto
                cn.Execute(sql)
            Next

            ' Successivo becomes Budget minus Precedente minus the twelve month columns.
            sql = "Update previsionaleanno Set Successivo = Budget -Precedente"
            For i = 1 To 12
                sql = sql + vbCrLf + "-Mese" & i
            Next
            sql = sql + vbCrLf + "Where SiNo =1"
            sql = sql + vbCrLf + "AND ANNO = " & a
            If IsNt(C_Progetto) = False Then
                sql = sql + vbCrLf + "  AND  idProposta = " & C_Progetto
            End If
            sql = sql + vbCrLf + "And PMese>0"
            cn.Execute(sql)

            Update_SuccessiviOpenCY(C_Progetto, a)
            Update_PrecedentiOpened(C_Progetto, a)
        Next
        Exit Sub
DaErrore:
        ' Saves the last statement text; Resume Next continues after the failing line.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
