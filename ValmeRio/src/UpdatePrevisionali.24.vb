' Overwrites budget forecast rows with actual spending for periods that are already closed. Rows
' from years before the year of C_Dat, optionally limited to one project, have every month and the
' previous/next columns copied from their Spese counterparts, and SpeseD is then recomputed as the
' remaining budget. Rows from C_Dat's own year have only the months that C_Dat has fully closed
' copied. Every statement runs on the shared connection cn through the shared sql variable.
Imports ADODB
Partial Module UpdatePrevisionali
    Public Sub UpdatePrevCloseM(ByVal C_progetto As Double, ByVal C_Dat As Date)
        ' A failing UPDATE is logged and skipped, and the later updates still run.
        On Error GoTo errori
        If TreatForms.IsLd("Avvio_Previsionali") = True Then
            Avvio_Previsionali.Label5.Text = "Update closed periods ..... "
            Avvio_Previsionali.Label6.Text = "Save preview equal to espenditures for closed periods"
            Avvio_Previsionali.Refresh()
        End If
        Dim Anno As Integer = Year(C_Dat)
        Dim Where As String = "" _
                  & vbCrLf & "  Anno <" & Anno


        ' The IdProposta filter is added only when IsNt returns False for C_progetto; otherwise
        ' every project is updated.
        If IsNt(C_progetto) = False Then
            Where = Where _
                  & vbCrLf & " and IdProposta=" & C_progetto


        End If
        ' solo quando they sont nulle
        sql = "UPDATE PrevisionaleAnno Set SpeseD=0 where Spesed IS NULL  "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno set Mese1=Spese1 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese2=Spese2 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese3=Spese3 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese4=Spese4 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese5=Spese5 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese6=Spese6 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese7=Spese7 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese8=Spese8 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese9=Spese9 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese10=Spese10 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese11=Spese11 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Mese12=Spese12 "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        sql = "UPDATE PrevisionaleAnno Set Precedente=SpeseP "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        ' Successivo must take SpeseD before the next statement overwrites it, and the earlier
        ' null-to-zero step makes it receive 0 instead of NULL.
        sql = "UPDATE PrevisionaleAnno Set Successivo=SpeseD "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)

        ' SpeseD becomes the part of Budget not yet spent. For example, Budget 1000, SpeseP 200
        ' and months totalling 500 give 300.
        sql = "UPDATE PrevisionaleAnno Set SpeseD=Budget - (SpeseP+Spese1+Spese2+ Spese3+ Spese4+ Spese5+ Spese6+ Spese7+ Spese8+ Spese9+ Spese10+ Spese11+ Spese12)  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & Where
        cn.Execute(sql)


        Dim mese As Integer = Month(C_Dat)
        ' Day 0 of the following month is the last day of C_Dat's month, so C_Dat's month counts
        ' as closed only when C_Dat is its last day.
        Dim Ultimo_Giorno As Date = DateSerial(Year(C_Dat), DatePart(DateInterval.Month, C_Dat) + 1, 0)
        If Ultimo_Giorno <> C_Dat Then
            mese = mese - 1
        End If
        ' For example, the last day of month 3 keeps mese 3, the 15th of month 3 gives 2, and any
        ' earlier day of month 1 gives 0, so no current-year month is copied.
        If mese = 0 Or mese < 0 Then Exit Sub

        ' The second pass targets only C_Dat's year, and later years are left untouched.
        Where = "" _
                  & vbCrLf & "  Anno=" & Anno


        If IsNt(C_progetto) = False Then
            Where = Where _
                  & vbCrLf & " and IdProposta=" & C_progetto


        End If
        ' Months after mese keep their forecast values.
        For MeseL = 1 To mese


            sql = "UPDATE PrevisionaleAnno Set Mese" & MeseL & "=Spese" & MeseL & " "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & Where
            cn.Execute(sql)

        Next MeseL
        Exit Sub
errori:
        ' The text of the failing statement is saved before Resume Next continues with the
        ' following line.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
