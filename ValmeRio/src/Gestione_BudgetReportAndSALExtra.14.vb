' Recomputes the report amounts (DareRendiconto, AvereRendiconto) and the stored exchange rate for
' one project's rows in the ledger table named by NomeContabilità, over the date range typed in
' DataInizio and DataFine. It first resets rows in the selected currency Id_Valuta to their raw
' amounts at rate 1. It then walks the Cambiuic rate periods of the other currencies and converts
' each period's rows by a cross rate, and finally converts the rows with idValuta 1001 month by
' month using TassoInforEuro. Each conversion is a pair of UPDATEs with identical filters: the
' first writes the rate scaled by 1,000,000 and the second divides it back. The recordset rrcd20
' and the Passi/Passo_attuale progress counters are shared by both loops and released through
' Close_rrcd.
Imports System.Management
Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    Private Sub ConvertInCurrencyFromEuroUIC()
        Dim Coe As Double
        Dim Rata As Double
        Coe = 0
        ' Returns without changing anything when the project or either date is missing or not a
        ' valid date, since every query below embeds them.
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(DataInizio.Text) Then Exit Sub
        If IsNt(DataFine.Text) Then Exit Sub
        If Not IsDate(DataInizio.Text) Then Exit Sub
        If Not IsDate(DataFine.Text) Then Exit Sub

        ' Reset step: in the selected currency the report amounts equal the raw deposit and
        ' withdrawal amounts. It applies to the project's rows dated in the range, whichever date
        ' column DataRep selects.
        sql = "Update " & NomeContabilità & " "
        sql = sql & vbCrLf & "  set DareRendiconto =ImportoDepositi  , AvereRendiconto=ImportoPrelievi, tassocambio=1  "

        sql = sql & vbCrLf & "  Where (idprogettorendiconto =" & Id_Progetto & " )"
        sql = sql & vbCrLf & "  and  idValuta = " & Id_Valuta
        sql = sql & vbCrLf & "  and "

        If DataRep Then
            sql = sql & vbCrLf & "  DataReport "
        Else
            sql = sql & vbCrLf & "  datatransazione "
        End If

        sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)

        EseguiSqlComm(sql)

        ' Lists each distinct rate period (currency code, Inizio, Fine, Tasso) for currencies
        ' other than Id_Valuta, matching valute to Cambiuic by description. When Check2 is
        ' unchecked, only periods starting inside the form's range are kept. Results are ordered
        ' by currency and then period start.
        sql = "SELECT     "
        sql = sql & vbCrLf & "  TOP 100 PERCENT "
        sql = sql & vbCrLf & "  Cambiuic.IsoValuta, "
        sql = sql & vbCrLf & "  Cambiuic.Inizio, "
        sql = sql & vbCrLf & "  Cambiuic.Fine, "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".IdValuta, "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".tassocambio, "
        sql = sql & vbCrLf & "  valute.descrizione, "
        sql = sql & vbCrLf & "  Cambiuic.Tasso"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & "  Cambiuic "
        sql = sql & vbCrLf & "  INNER JOIN"
        sql = sql & vbCrLf & "  valute  ON Cambiuic.IsoValuta = valute.Descrizione"
        sql = sql & vbCrLf & "  INNER JOIN"
        sql = sql & vbCrLf & "  partitadoppia ON " & NomeContabilità & ".IdValuta = valute.Id"

        sql = sql & vbCrLf & "  Where (" & NomeContabilità & ".idprogettorendiconto =" & Id_Progetto & ")"
        If Check2.CheckState <> System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & "  and (Cambiuic.Inizio BETWEEN " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & "  )"
        End If
        sql = sql & vbCrLf & "  and not " & NomeContabilità & ".IdValuta= " & Id_Valuta

        sql = sql & vbCrLf & "  GROUP BY "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".IdValuta, "
        sql = sql & vbCrLf & "  valute.Descrizione, "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".tassocambio, "
        sql = sql & vbCrLf & "  Cambiuic.IsoValuta, "
        sql = sql & vbCrLf & "  Cambiuic.Inizio,"
        sql = sql & vbCrLf & "  Cambiuic.Fine,"
        sql = sql & vbCrLf & "  Cambiuic.Tasso"
        sql = sql & vbCrLf & "  ORDER BY Cambiuic.IsoValuta, Cambiuic.Inizio"

        ' A keyset cursor lets MoveLast give a usable RecordCount for sizing the progress steps.
        rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Passi = 0
        Passo_attuale = 0
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            ' Progress per record, e.g. Maximum 100 over 8 periods gives 12.5 per period.
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            ProgressBar1.Visible = True
            rrcd20.MoveFirst()
        Else
            Close_rrcd()
            GoTo saltino
        End If
        While Not rrcd20.EOF
            Coe = rrcd20!Tasso
            ' Cross rate: the period's Tasso times the reciprocal of TassoUIC for the currency
            ' chosen in DCValute at the period start. Example: Tasso 1.2 and TassoUIC 0.8 give
            ' Rata 1.25 and Coe 1.5.
            Rata = 1 / TassoUIC(DCValute.Text, rrcd20!Inizio)
            Coe = Coe * Rata
            If IsNt(Coe) Then Coe = 1
            ' Scaling by a million and truncating to an integer keeps six decimals while putting
            ' no culture-dependent decimal separator into the SQL text. For example, 1.5 becomes
            ' 1500000, and a withdrawal of 300 then becomes round(300*1000000/1500000, 2) =
            ' 200.00.
            Coe = Int(Math.Round(Coe * 1000000, 0))
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "  AvereRendiconto = round(importoprelievi * 1000000/  (" & Coe & "), 2),"
            sql = sql & vbCrLf & "  DareRendiconto = round(importodepositi * 1000000/  (" & Coe & "), 2)"
            sql = sql & vbCrLf & " , TassoCambio = " & Coe
            sql = sql & vbCrLf & "  where "
            ' Rows with ReportLocked set are never touched by either update of the pair.
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "

            sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
            ' When S_Unione is set, Stringa_Unione is appended inside the parenthesis that holds
            ' the project condition.
            If S_Unione Then sql = sql & Stringa_Unione

            sql = sql & vbCrLf & " ) and ( "
            ' With Check2 checked, the rate period is matched on datafattura; otherwise it is
            ' matched on the same date column DataRep picks for the overall range.
            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & "  datafattura "
            Else
                If DataRep = 0 Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
            End If


            Dim datx1 As Date
            Dim datx2 As Date
            datx1 = rrcd20!Inizio
            datx2 = rrcd20!Fine

            sql = sql & vbCrLf & "  between " & StringaData(datx1)
            sql = sql & vbCrLf & "  AND " & StringaData(datx2)
            sql = sql & vbCrLf & " ) "

            ' A row must also fall inside the form's overall range, so a rate period that runs
            ' past DataFine updates only rows within the range.
            sql = sql & vbCrLf & "  and ("
            If DataRep = 0 Then
                sql = sql & vbCrLf & "  datatransazione "
            Else
                sql = sql & vbCrLf & "  DataReport "
            End If
            sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  AND " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " ) "

            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & " (idValuta = " & rrcd20!IdValuta & " )"

            EseguiSqlComm(sql)
            ' Divides the stored rate back to its real value, e.g. 1500000 to 1.5. The WHERE must
            ' stay identical to the previous update; otherwise some rows would keep a scaled rate
            ' or be divided twice.
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "   TassoCambio = TassoCambio/1000000"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto

            If S_Unione Then sql = sql & Stringa_Unione

            sql = sql & vbCrLf & " ) and ( "
            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & "  datafattura "
            Else
                If DataRep = 0 Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
            End If


            datx1 = rrcd20!Inizio
            datx2 = rrcd20!Fine

            sql = sql & vbCrLf & "  between " & StringaData(datx1)
            sql = sql & vbCrLf & "  AND " & StringaData(datx2)
            sql = sql & vbCrLf & " ) "

            sql = sql & vbCrLf & "  and ("
            If DataRep = 0 Then
                sql = sql & vbCrLf & "  datatransazione "
            Else
                sql = sql & vbCrLf & "  DataReport "
            End If
            sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  AND " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & " (idValuta = " & rrcd20!IdValuta & " )"

            EseguiSqlComm(sql)
            Passo_attuale = Passo_attuale + Passi
            ' Clamped so rounding in Passi cannot push the bar past its maximum.
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
            ProgressBar1.Value = Passo_attuale
            rrcd20.MoveNext()
        End While
        Close_rrcd()
saltino:
        ' Second phase: finds whether the project has rows with idValuta 1001. Grouping on a
        ' single project id yields at most one record, so the outer loop runs at most once.
        sql = "Select "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".IDprogettorendiconto as IDprogettorendiconto from partitadoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & " )  "

        sql = sql & vbCrLf & "  and idValuta = 1001"

        sql = sql & vbCrLf & "  group by " & NomeContabilità & ".IDprogettorendiconto  "

        rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Passi = 0
        Passo_attuale = 0
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()
        Else
            Close_rrcd()
            GoTo saltino1
        End If
        While Not rrcd20.EOF
            ' Any error inside the monthly loop jumps to vaiavanti, whose Resume Next continues
            ' with the following statement.
            On Error GoTo vaiavanti
            Dim datai As Date
            Dim dataf As Date

            datai = DataInizio.Text
            ' DateSerial with day 0 gives the last day of datai's month, e.g. a start of 15 March
            ' gives 31 March, so the first window may begin mid-month.
            dataf = DateSerial(Year(datai), Month(datai) + 1, 0)
            Do Until datai > DataFine.Text
                Coe = 1
                ' Rata is reset to 0 so that, if TassoInforEuro raises an error, Resume Next
                ' leaves it at 0 and the month is skipped.
                Rata = 0
                Rata = 1 / TassoInforEuro(DCValute.Text, datai)
                If Rata = 0 Then GoTo prossimoMese
                Coe = Coe * Rata
                If IsNt(Coe) Then Coe = 1
                Coe = Int(Math.Round(Coe * 1000000, 0))
                ' Here the euro columns are converted, not the importo columns, and the window is
                ' the single month datai..dataf with no check against DataFine.
                sql = " Update " & NomeContabilità & " set  "
                sql = sql & vbCrLf & "  AvereRendiconto = round(europrelievi * 1000000/  (" & Coe & "), 2),"
                sql = sql & vbCrLf & "  DareRendiconto = round(eurodepositi * 1000000/  (" & Coe & "), 2)"
                sql = sql & vbCrLf & " , TassoCambio = " & Coe
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "  ( idprogettorendiconto = " & rrcd20!idprogettorendiconto
                sql = sql & vbCrLf & " ) and ( "
                If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & "  datafattura "
                Else
                    If DataRep = 0 Then
                        sql = sql & vbCrLf & "  datatransazione "
                    Else
                        sql = sql & vbCrLf & "  DataReport "
                    End If
                End If
                sql = sql & vbCrLf & "  between " & StringaData(datai)
                sql = sql & vbCrLf & "  AND " & StringaData(dataf)
                sql = sql & vbCrLf & " ) and "
                sql = sql & vbCrLf & " (idValuta = 1001)"
                EseguiSqlComm(sql)

                ' Paired divide-back for the month just converted; its filters mirror the update
                ' above.
                sql = " Update " & NomeContabilità & " set  "
                sql = sql & vbCrLf & "  TassoCambio = TassoCambio/1000000"
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "  ( idprogettorendiconto = " & rrcd20!idprogettorendiconto
                sql = sql & vbCrLf & " ) and ( "
                If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    sql = sql & vbCrLf & "  datafattura "
                Else
                    If DataRep = 0 Then
                        sql = sql & vbCrLf & "  datatransazione "
                    Else
                        sql = sql & vbCrLf & "  DataReport "
                    End If
                End If
                sql = sql & vbCrLf & "  between " & StringaData(datai)
                sql = sql & vbCrLf & "  AND " & StringaData(dataf)
                sql = sql & vbCrLf & " ) and "
                sql = sql & vbCrLf & " (idValuta = 1001)"
                EseguiSqlComm(sql)
prossimoMese:
                ' Moves to the first day of the next month and its last day, e.g. 1 April and 30
                ' April. The loop stops once datai passes DataFine, so the last window runs to the
                ' end of its month.
                datai = DateSerial(Year(dataf), Month(dataf) + 1, 1)
                dataf = DateSerial(Year(datai), Month(datai) + 1, 0)
            Loop
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
            ProgressBar1.Value = Passo_attuale
            rrcd20.MoveNext()
        End While
        Close_rrcd()
saltino1:
        ' Common exit: restores the cursor and hides both progress bars. Close_rrcd runs here too
        ' because the jump to saltino1 can arrive with rrcd20 already closed or still open.
        Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
        Close_rrcd()
        Exit Sub
        Resume saltino1
vaiavanti:

        Resume Next
    End Sub
End Class
