' Rebases a project's ledger rows into one chosen currency by filling DareRendiconto and
' AvereRendiconto from the raw deposit and withdrawal amounts for the form's date range. Rows
' already in the form's currency Id_Valuta are copied one to one. Rows in each other currency are
' divided by the ratio of that currency's average CambiInfoEuro rate to the selected currency's
' average rate from TassoMedioInforEuro. Rows with idValuta 1001 are then divided by the selected
' currency's average rate alone. Both passes reuse the recordset rrcd20, the sql string and the
' progress counters Passi and Passo_attuale, so each pass closes rrcd20 before the next one opens
' it.
Partial Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rates are rounded to six decimals and carried into the SQL text as integers scaled by
    ''' 1,000,000. The amount updates skip rows whose ReportLocked is non-zero.
    ''' </summary>
    Private Sub ConvertInCurrencyMediaInforeuro()

        Dim CambioMedio As Double = 0
        Dim Conversione As Double

        ' Each guard exits silently, with no message and no database change, when a required input
        ' is missing.
        If IsNothing.IsNt(Id_Progetto) Then
            Exit Sub
        End If

        If IsNothing.IsNt(DataInizio.Text) Then
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Then
            Exit Sub
        End If

        ' The texts are checked with IsDate here, before CDate is applied to them further down.
        If Not IsDate(DataInizio.Text) Then
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            Exit Sub
        End If

        '_________________________________________________________________________________

        '30/11/2006
        'calcolo le voci in Valuta Estera come voci in Euro

        ' Primo passo
        '''data iniziale e data finale
        EseguiSqlComm("Update " + NomeContabilità + " set tassocambio = 1 where idValuta = 1001 and idprogettorendiconto =" & Id_Progetto)

        ' After the 1001 rows get rate 1, rows already in the report currency Id_Valuta are copied
        ' one to one into the report columns. This step chooses between DataReport and
        ' datatransazione through DataRep only; unlike the later updates, it does not look at
        ' Check2.
        sql = "Update " & NomeContabilità & " "
        sql = sql & vbCrLf & "  set DareRendiconto =ImportoDepositi " & " , AvereRendiconto=ImportoPrelievi, tassocambio=1  "
        sql = sql & vbCrLf & "  Where (idprogettorendiconto =" & Id_Progetto & " )"
        sql = sql & vbCrLf & "  and (ReportLocked =0 or ReportLocked is null) "
        sql = sql & vbCrLf & "  and  idValuta = " & Id_Valuta
        sql = sql & vbCrLf & "  and "
        If DataRep Then
            sql = sql & vbCrLf & "  DataReport "
        Else
            sql = sql & vbCrLf & "  datatransazione "
        End If
        sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)

        EseguiSqlComm(sql)
        ' Returns one row per foreign currency: the project's ledger joined to valute and to
        ' CambiInfoEuro by ISO code, averaging the CambiInfoEuro rates whose Inizio falls inside
        ' the range. A currency with no rate in the range is absent from the result, so this loop
        ' leaves its rows unconverted.
        sql = "SELECT     "
        sql = sql & vbCrLf & "  CambiInfoEuro.IsoValuta, "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".IdValuta, "
        sql = sql & vbCrLf & "  avg(" & NomeContabilità & ".tassocambio) as tassocambio, "
        sql = sql & vbCrLf & "  valute.descrizione, "
        sql = sql & vbCrLf & "  avg(CambiInfoEuro.Tasso) as Tasso"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & "  partitadoppia  "
        sql = sql & vbCrLf & "  INNER JOIN"
        sql = sql & vbCrLf & "  valute ON " & NomeContabilità & ".IdValuta = valute.Id"
        sql = sql & vbCrLf & "  INNER JOIN"
        sql = sql & vbCrLf & "  CambiInfoEuro ON CambiInfoEuro.IsoValuta = valute.Descrizione"
        sql = sql & vbCrLf & "  Where (" & NomeContabilità & ".idprogettorendiconto =" & Id_Progetto & ")"
        sql = sql & vbCrLf & "  and (CambiInfoEuro.Inizio  "
        sql = sql & vbCrLf & "  BETWEEN " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & "  )"
        ' Excluding Id_Valuta keeps the rows copied one to one above out of the conversion loop.
        sql = sql & vbCrLf & "  and not " & NomeContabilità & ".IdValuta= " & Id_Valuta
        sql = sql & vbCrLf & "  GROUP BY "
        sql = sql & vbCrLf & "  " & NomeContabilità & ".IdValuta, "
        sql = sql & vbCrLf & "  valute.Descrizione, "
        sql = sql & vbCrLf & "  CambiInfoEuro.IsoValuta"
        '21/02/2008
        sql = sql & vbCrLf & "  ORDER BY CambiInfoEuro.IsoValuta"

        rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0
        ' RecordCount is read after MoveLast, and the cursor goes back with MoveFirst before the
        ' loop. With no currency to convert, control goes straight to the second pass.
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount

            ' This is the progress share per currency. With a Maximum of 100 and three currencies,
            ' each step adds 33.333333, and the clamp below keeps the accumulated rounding from
            ' going past Maximum.
            Passi = Math.Round(Me.ProgressBar1.Maximum / Passi, 6)

            ProgressBar1.Visible = True
            rrcd20.MoveFirst()
        Else
            Close_rrcd()
            GoTo Fine

        End If
        While Not rrcd20.EOF
            ' From here on, a runtime error jumps to Errore, which shows the message and resumes
            ' at the following statement, so the loop carries on.
            On Error GoTo Errore
            'trovo il cambio medio di ogni giorno 
            '1- trovo il cambio medio  di quella valuta
            CambioMedio = rrcd20.Fields("Tasso").Value
            ' Conversione becomes the row currency's rate over the selected currency's rate. For
            ' example, a CambiInfoEuro average of 1.5 and a TassoMedioInforEuro of 1.2 for the
            ' currency in DCValute give 1 / 1.2 * 1.5 = 1.25.
            Conversione = 1 / TassoMedioInforEuro(DCValute.Text, CDate(DataInizio.Text), CDate(DataFine.Text))
            '___________________________
            Conversione = Conversione * CambioMedio
            ' A missing result falls back to 1, which leaves the amounts at their raw value.
            If IsNothing.IsNt(Conversione) Then
                'modifica inserita il 
                'mi ha impedito di registrare
                'le valute con tassocambio zero
                Conversione = 1
            End If
            ' Scales the rate to an integer with six implied decimals: 1.25 becomes 1250000, and
            ' 1.2345678 becomes 1234568.
            Conversione = Int(Math.Round(Conversione * 1000000, 0))
            'divido 
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "  AvereRendiconto = round(importoprelievi * 1000000/  (" & Conversione & "), 2),"
            sql = sql & vbCrLf & "  DareRendiconto = round(importodepositi * 1000000/  (" & Conversione & "), 2)"
            sql = sql & vbCrLf & " , TassoCambio = " & Conversione
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
            ' When S_Unione is set, Stringa_Unione is appended inside the same parenthesis as the
            ' project condition, so it extends that condition rather than the date or currency
            ' filters.
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & " ) and ( "
            ' Check2 selects datafattura as the date column; otherwise DataRep chooses between
            ' DataReport and datatransazione. All three updates build this choice the same way, so
            ' they match the same rows.
            If Check2.CheckState = Windows.Forms.CheckState.Checked Then
                'dataregistrazione
                sql = sql & vbCrLf & "  datafattura "
                '  altrimenti quella di transazione
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
            End If
            sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  AND " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & " (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            sql = sql & vbCrLf & "  and importodepositi < 999999999 and importoprelievi < 999999999"

            EseguiSqlComm(sql)
            ' A row with either amount at or above 999999999 takes this form for both amounts. It
            ' divides by the rate before multiplying, so the amount times 1,000,000 is never
            ' formed.
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "  AvereRendiconto = round(importoprelievi / " & Conversione & "* 1000000, 2),"
            sql = sql & vbCrLf & "  DareRendiconto = round(importodepositi / " & Conversione & "* 1000000, 2)"
            sql = sql & vbCrLf & " , TassoCambio = " & Conversione
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & " ) and ( "
            If Check2.CheckState = Windows.Forms.CheckState.Checked Then
                'dataregistrazione
                sql = sql & vbCrLf & "  datafattura "
                '  altrimenti quella di transazione
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
            End If
            sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  AND " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & " (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            sql = sql & vbCrLf & "  and (importodepositi >= 999999999 OR importoprelievi >= 999999999)"

            EseguiSqlComm(sql)

            ' Turns the scaled TassoCambio back into the real rate, for example 1250000 into 1.25.
            ' It has no amount filter, so it covers the rows of both updates above. It must run
            ' exactly once per currency, after them, because running it again on the same rows
            ' would divide again.
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "   TassoCambio = TassoCambio / 1000000"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & " ) and ( "
            If Check2.CheckState = Windows.Forms.CheckState.Checked Then
                'dataregistrazione
                sql = sql & vbCrLf & "  datafattura "
                '  altrimenti quella di transazione
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
            End If
            sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  AND " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & " (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            EseguiSqlComm(sql)

            ' Advances the bar by one currency's share, clamped to Maximum.
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > Me.ProgressBar1.Maximum Then
                Passo_attuale = ProgressBar1.Maximum
            End If
            ProgressBar1.Value = Passo_attuale

            rrcd20.MoveNext()
        End While
        Close_rrcd()


Fine:
        '_________________________________
        ' Secondo passo
        '''data iniziale e data finale
        sql = "Select "
        ' The second pass first checks whether the project has any rows in idValuta 1001; if there
        ' are none, it jumps to Fine2.
        sql = sql & vbCrLf & "  " & NomeContabilità & ".IDprogettorendiconto as IDprogettorendiconto from partitadoppia "
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".IDprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & "  and idValuta = 1001"
        sql = sql & vbCrLf & "  group by " & NomeContabilità & ".IDprogettorendiconto  "
        rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0
        If Not rrcd20.EOF Then

            rrcd20.MoveLast()
            Passi = CDbl(Colonne.Text)

            Passi = Math.Round(Me.ProgressBar1.Maximum / Passi, 6)
            rrcd20.Close()
        Else
            Close_rrcd()
            GoTo Fine2

        End If
        On Error GoTo Errore
        Dim DataI As Date = CDate(DataInizio.Text), DataF As Date = CDate(DataFine.Text)
        Conversione = 1
        CambioMedio = 1
        Dim CambioMedio1001 As Double = TassoMedioInforEuro(DCValute.Text, DataI, DataF)
        ' CambioMedio is fixed at 1, so the 1001 rows are divided by the selected currency's
        ' average rate alone. An average of 0.8 gives 1 / 0.8 = 1.25, scaled to 1250000, so an
        ' amount of 100 becomes 80.00.
        Conversione = CambioMedio / CambioMedio1001

        If IsNothing.IsNt(Conversione) Then
            'modifica inserita il 
            'mi ha impedito di registrare
            'le valute con tassocambio zero
            Conversione = 1
        End If
        Conversione = Int(Math.Round(Conversione * 1000000, 0))
        'divido 
        sql = " Update " & NomeContabilità & " set  "
        sql = sql & vbCrLf & "  AvereRendiconto = round(importoprelievi * 1000000/  (" & Conversione & "), 2),"
        sql = sql & vbCrLf & "  DareRendiconto = round(importodepositi * 1000000/  (" & Conversione & "), 2)"
        ' Unlike the loop, this update writes TassoCambio already unscaled, as 1.25 rather than
        ' 1250000. The decimal literal keeps the division from being done on integers.
        sql = sql & vbCrLf & " , TassoCambio = " & Conversione & " / 1000000.0"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & " ) and ( "
        If Check2.CheckState = Windows.Forms.CheckState.Checked Then
            'dataregistrazione
            sql = sql & vbCrLf & "  datafattura "
            '  altrimenti quella di transazione
        Else
            If DataRep = False Then
                sql = sql & vbCrLf & "  datatransazione "
            Else
                sql = sql & vbCrLf & "  DataReport "
            End If
        End If
        sql = sql & vbCrLf & "  between " & StringaData(DataI)
        sql = sql & vbCrLf & "  AND " & StringaData(DataF)
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & " (idValuta = 1001)"
        EseguiSqlComm(sql)
Fine2:
        ' Both passes exit through here: it restores the cursor, hides the progress bar and calls
        ' Close_rrcd on the shared recordset.
        Me.Cursor = Cursors.Default
        ProgressBar1.Visible = 0

        Close_rrcd()
        Exit Sub
        Resume Fine2
Errore:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so processing goes
        ' on once the message is dismissed.
        Resume Next

    End Sub


End Class
