' Recomputes the forecast table PrevisionaleAnno through a fixed sequence of SQL statements on the
' shared connection cn, either for one project or for the whole table. It first derives each row's
' start date, end date and month count from the progetti table and the chosen year. It then flags
' rows whose twelve monthly amounts are all zero and that still have budget left, and spreads the
' remainder Budget minus Precedente evenly over Mesi into PMese. Later steps clamp PMese for
' small, negative or NULL results and record OverSpent. Each statement reads columns written by
' earlier ones, so their order matters, and a failing statement is logged while the run continues.
Partial Module UpdatePrevisionali
    Public Sub Update_PrevisionaleRapido(ByVal C_Progetto As Double, ByVal PChiusi As Boolean)
        Dim AnnoInizio As Integer
        Dim AnnoFine As Integer
        Dim AnnoSuccessivo As Integer

        Dim rr As ADODB.Recordset
        Dim Successivo As Integer


        ' Progress text is written only when the Avvio_Previsionali form is loaded, so the routine
        ' also runs without that form.
        If TreatForms.IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label5.Text = "Update preview current and next periods"
            Avvio_Previsionali.Label6.Text = "Update preview current  and next periods"
            Avvio_Previsionali.Refresh()
        End If

        On Error Resume Next
        ' From here a failing statement jumps to errore, which logs the SQL text and resumes at
        ' the statement after the failing one, so one failed update does not stop the rest.
        On Error GoTo errore

        ' The correlated subquery copies the project start date from the progetti row whose id
        ' matches idproposta. The project filter is appended only when IsNt(C_Progetto) returns
        ' False; otherwise every row is updated.
        sql = "UPDATE PrevisionaleAnno set DataIniP  = (Select idDatestart from progetti"
        sql = sql & vbCrLf & " Where id = Previsionaleanno.idproposta)"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)


        sql = "UPDATE PrevisionaleAnno set DataFin = (Select IdDateProroga from progetti"
        sql = sql & vbCrLf & " Where id = Previsionaleanno.idproposta)"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        ' DataIni first becomes 1 January of the current year when PChiusi is True, otherwise 1
        ' January of the year of Id_DataEsercizio.
        If PChiusi Then
            sql = "UPDATE PrevisionaleAnno set DataIni  = " & StringaData("01/01/" & Year(Today))
        Else
            sql = "UPDATE PrevisionaleAnno set DataIni  = " & StringaData("01/01/" & Year(Id_DataEsercizio))
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)


        ' Together with the step above, this makes DataIni the later of the year start and the
        ' project start, e.g. 01/01 and a project start of 15/03 give 15/03.
        sql = "UPDATE PrevisionaleAnno set DataIni  = DataIniP where DataIniP> DataIni"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        ' DATEDIFF counts the month boundaries crossed, so the +1 counts both end months: 15/03 to
        ' 31/12 gives 9 + 1 = 10 months.
        sql = "UPDATE PrevisionaleAnno set Mesi = DATEDIFF(Month, DataINi, DataFin) +1 "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  where  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        ' Spans of 0 to 30 days count as one month. For example, 20/01 to 05/02 would
        ' otherwise give 2. A project that ended before DataIni keeps Mesi 0, and the PMese
        ' division below then gives NULL, which becomes 0.
        sql = "UPDATE PrevisionaleAnno set Mesi = 1 where  DATEDIFF(Day, DataINi, DataFin) <= 30 AND DATEDIFF(Day, DataINi, DataFin) >= 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        ' A DataFin in an earlier month than DataIni gives a negative count, e.g. two months
        ' earlier gives -2 + 1 = -1, which is clamped to 0 here.
        sql = "UPDATE PrevisionaleAnno SET Mesi =0 where Mesi < 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        ' When PChiusi is True, AnnoInizio is the current year, otherwise the year of
        ' F_DataEsercizio(); it bounds the ANNO >= filters of the flag and PMese steps below.
        If PChiusi Then
            AnnoInizio = Year(Today)
        Else
            AnnoInizio = Year(F_DataEsercizio())
        End If

        If PChiusi Then
            AnnoFine = Year(Today) - 1
        Else
            AnnoFine = Year(Id_DataBilancio)
        End If
        Successivo = Year(Today)

        rr = rrcd1
        sql = "Select Max(Anno) as anno from previsionaleanno "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        Else
            sql = sql & vbCrLf & " where idProposta > 10000001 "
        End If

        sql = sql & vbCrLf & " And Anno > " & AnnoFine

        rr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rr.EOF = False Then
            If Not IsDBNull(rr.Fields("anno").Value) Then
                Successivo = rr.Fields("anno").Value
            End If
        End If
        rr.Close()
        rr = Nothing

        'CALCOLO COSTO AL MESE
        sql = "Update previsionaleanno Set  SiNo =0"
        cn.Execute(sql)


        ' Errors creating the view are skipped without logging, so an existing PrevInseriti view
        ' does not stop the run; later commands go to errore again.
        On Error Resume Next
        sql = "CREATE VIEW PrevInseriti AS  ("
        sql = sql & vbCrLf & " Select IdProposta, ANNO ,SUM(Mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12) AS Preview"
        sql = sql & vbCrLf & " FROM previsionaleanno "
        sql = sql & vbCrLf & " GROUP By IdProposta, ANNO"
        sql = sql & vbCrLf & " HAVING SUM(Mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)<>0"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        On Error GoTo errore

        AnnoSuccessivo = Year(Today)

        ' A row is flagged when all twelve monthly amounts are zero, its year is at least
        ' AnnoInizio, budget remains above Precedente, and IdRisorsa is not 7.
        sql = "Update previsionaleanno Set  SiNo =1"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " Mese1 =0"
        sql = sql & vbCrLf & " AND mese2=0"
        sql = sql & vbCrLf & " AND mese3=0"
        sql = sql & vbCrLf & " AND mese4=0"
        sql = sql & vbCrLf & " AND mese5=0"
        sql = sql & vbCrLf & " AND mese6=0"
        sql = sql & vbCrLf & " AND mese7=0"
        sql = sql & vbCrLf & " AND mese8=0"
        sql = sql & vbCrLf & " AND mese9=0"
        sql = sql & vbCrLf & " AND mese10=0"
        sql = sql & vbCrLf & " AND mese11=0"
        sql = sql & vbCrLf & " AND mese12=0"
        sql = sql & vbCrLf & " AND ANNO >= " & AnnoInizio
        sql = sql & vbCrLf & " AND (Budget - Precedente) >0 "
        sql = sql & vbCrLf & " AND Not IdRisorsa = 7"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        Dim NumMese As Integer
        NumMese = 0
        ' The column name is built from the loop counter, giving one UPDATE for each of Mese1 to
        ' Mese12 on the flagged rows.
        For NumMese = 1 To 12
            sql = "Update previsionaleanno Set  "
            sql = sql & vbCrLf & " Mese" & NumMese & " =0"
            sql = sql & vbCrLf & " WHERE ANNO >= " & AnnoInizio
            sql = sql & vbCrLf & " AND Sino=1 "
            sql = sql & vbCrLf & " AND Not IdRisorsa = 7"
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
            End If
            cn.Execute(sql)

        Next NumMese
        sql = "Update previsionaleanno Set  "
        sql = sql & vbCrLf & "  Successivo=0"
        sql = sql & vbCrLf & " WHERE ANNO >= " & AnnoInizio
        sql = sql & vbCrLf & " AND Sino=1 "
        sql = sql & vbCrLf & " AND Not IdRisorsa = 7"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If

        cn.Execute(sql)

        ' PMese spreads the remaining budget evenly: Budget 1200, Precedente 200 and Mesi 4 give
        ' ROUND(1000 / 4, 2) = 250.00. NULLIF turns Mesi 0 into NULL, so the division yields NULL
        ' instead of raising a divide-by-zero error.
        sql = "Update previsionaleanno Set "
        sql = sql & vbCrLf & "  PMese =   ROUND( (PrevisionaleAnno.Budget-PrevisionaleAnno.Precedente) / NULLIF(PrevisionaleAnno.Mesi, 0), 2)  "
        sql = sql & vbCrLf & ", Successivo = 0"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " Sino = 1"
        sql = sql & vbCrLf & " AND ANNO >= " & AnnoInizio
        sql = sql & vbCrLf & " AND (Budget - Precedente) >0 "
        sql = sql & vbCrLf & " AND Not IdRisorsa = 7   "

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If

        cn.Execute(sql)

        ' A NULL left by the division, or any other NULL PMese in the table, becomes 0; this runs
        ' on all rows regardless of C_Progetto.
        sql = "Update previsionaleanno Set  PMese = 0  WHERE PMese Is NULL"
        cn.Execute(sql)


        sql = "Update previsionaleanno Set "
        sql = sql & vbCrLf & "  PMese =   ROUND( (PrevisionaleAnno.Budget-PrevisionaleAnno.Precedente) / NULLIF(PrevisionaleAnno.Mesi, 0), 2)  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " Sino = 1"
        sql = sql & vbCrLf & " AND ANNO >= " & AnnoInizio
        sql = sql & vbCrLf & " AND (Budget - Precedente) >0 "
        sql = sql & vbCrLf & " AND Not IdRisorsa = 7   "
        sql = sql & vbCrLf & " AND   Budget>Precedente  "

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If

        cn.Execute(sql)


        sql = "Update previsionaleanno Set "
        sql = sql & vbCrLf & "  PMese =   ROUND( (PrevisionaleAnno.Budget-PrevisionaleAnno.Precedente) / NULLIF(PrevisionaleAnno.Mesi, 0), 2)  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " Sino = 1"
        sql = sql & vbCrLf & " AND ANNO >= " & AnnoInizio
        sql = sql & vbCrLf & " AND (Budget - Precedente) >0 "
        sql = sql & vbCrLf & " AND Not IdRisorsa = 7   "
        sql = sql & vbCrLf & " AND   Budget>Precedente  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If

        cn.Execute(sql)

        sql = "Update previsionaleanno Set  PMese = 0  WHERE PMese Is NULL"
        cn.Execute(sql)

        ' Rows with no budget left get no monthly amount, whether or not they were flagged.
        sql = "Update previsionaleanno Set    PMese =   0 WHERE     Budget<=Precedente  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set  PMese = 0  WHERE PMese Is NULL"
        cn.Execute(sql)


        ' Runs on every row: a remainder under 100 is taken whole as PMese, e.g. Budget 1050 and
        ' Precedente 1000 give 50. Negative remainders also match here, which is why the next step
        ' must follow.
        sql = "Update previsionaleanno Set  PMese = (Budget-Precedente)  WHERE (Budget-Precedente) < 100"
        cn.Execute(sql)


        ' Clamps the negatives set by the step above, e.g. Budget 900 and Precedente 1000 first
        ' give -100 and then 0.
        sql = "Update previsionaleanno Set  PMese = 0  WHERE PMese <0"
        cn.Execute(sql)

        ' OverSpent holds how far spending went past the budget: Precedente 1300 and Budget 1000
        ' give 300, and equal values give 0.
        sql = "Update previsionaleanno Set OverSpent = Precedente - Budget" & vbCrLf & _
                 " WHERE   Precedente>=Budget  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)
        ' Exit Sub keeps normal flow from falling into the handler.
        Exit Sub
errore:
        SalvaInTxtComando(sql)
        ' Resume Next returns to the statement after the failing one, so the handler's only effect
        ' is recording the SQL text through SalvaInTxtComando.
        Resume Next

    End Sub
End Module
