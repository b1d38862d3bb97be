' Windows form that converts a project's ledger amounts with InforEuro rates: the user picks a
' project (and, for project id 10000001, a branch), confirms, and Command1_Click drives the whole
' run. Compute_Accounting_InforEuro first fills the euro columns of PartitaDoppia from each
' currency's rate periods, and when the report currency is the euro (id 1001) it also fills the
' report columns. For any other report currency, ConvertInCurrencyFromEuro then turns amounts into
' that currency using the ratio of two InforEuro rates. All steps share module-level state (sql,
' cn, rrcd20, Id_Progetto, Id_sede, NomeContabilità, DataRep, Passi, Passo_attuale) and the form's
' Check2 and Option51 choices, so Command1_Click must set that state before calling the
' conversions.
#Region "Imports"
Imports ADODB
#End Region

Partial Friend Class Cambi_ApplicaInforEuro
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Selected branch id: set by the branch picker, copied into Id_sede for the run, and forced to
    ''' 0 when a project other than 10000001 is chosen.
    ''' </summary>
    Dim C_Sede As Double
    ''' <summary>
    ''' Converts the project's ledger amounts into the report currency in two passes. Non-euro rows
    ''' are handled per InforEuro rate period, then euro rows (idValuta 1001) month by month. Rows
    ''' with ReportLocked set are never touched. Reads NomeContabilità and DataRep, which
    ''' Command1_Click sets before calling.
    ''' </summary>
    Private Sub ConvertInCurrencyFromEuro()
        Dim ldt_cambio As Double
        Dim ldt_data_inizio As Date
        Dim ldt_inforEuro As Double
        Dim TassoTrova As Double
        Dim ldc_tasso As Double
        Dim ldt_tasso As Double

        ' Stops quietly when no project is selected or its start date is missing or not a date,
        ' since both ends of the date windows depend on them.
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(F_DateStart(Id_Progetto)) Then Exit Sub
        If IsNt(Today) Then Exit Sub
        If Not IsDate(F_DateStart(Id_Progetto)) Then Exit Sub
        If Not IsDate(Today) Then Exit Sub

        On Error GoTo Inizio
Inizio:
        Dim CodRep As Double
        ' Report currency id and its ISO code; the ISO code picks the InforEuro rate used as the
        ' divisor for every non-euro row.
        CodRep = F_ValutaReport(Id_Progetto)
        Dim Sio As String
        Sio = F_ValutaIso(CodRep)
        On Error Resume Next
        ' Lists the distinct rate periods of each currency used by the project's entries, joining
        ' rates to currencies where the ISO code equals the currency description.
        sql = "SELECT     "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " CambiInfoEuro.IsoValuta, "
        sql = sql & vbCrLf & " CambiInfoEuro.Inizio, "
        sql = sql & vbCrLf & " CambiInfoEuro.Fine, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " CambiInfoEuro.Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiInfoEuro "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON partitadoppia.IdValuta = valute.Id ON CambiInfoEuro.IsoValuta = valute.Descrizione"
        sql = sql & vbCrLf & " Where (partitadoppia.idprogettorendiconto =" & CStr(Id_Progetto) & ")"
        ' With the invoice-date option off, only periods starting between the project start and
        ' today qualify; with it on, every period of the used currencies is taken.
        If Not Check2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and (CambiInfoEuro.Inizio "
            sql = sql & vbCrLf & " BETWEEN "
            sql = sql & StringaData(F_DateStart(Id_Progetto)) & " and " & StringaData((Today)) & vbCrLf & ")"
        End If
        ' The report currency itself is left out, since its rows need no cross conversion; quotes
        ' in the ISO code are doubled for the SQL literal.
        sql = sql & vbCrLf & " and not CambiInfoEuro.IsoValuta = '" & Replace(Sio, "'", "''") & "'"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CambiInfoEuro.IsoValuta, "
        sql = sql & vbCrLf & " CambiInfoEuro.Inizio,"
        sql = sql & vbCrLf & " CambiInfoEuro.Fine,"
        sql = sql & vbCrLf & " CambiInfoEuro.Tasso"
        sql = sql & vbCrLf & " ORDER BY partitadoppia.IdValuta,CambiInfoEuro.IsoValuta, CambiInfoEuro.Inizio"
        On Error GoTo canc_err

        ' Keyset cursor, so RecordCount is exact when sizing the progress bar.
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0
        ' Moving to the last record makes the count available, then MoveFirst rewinds for the
        ' loop. Each record advances the bar by Maximum / count rounded to six decimals: Maximum
        ' 100 and 8 periods give 12.5. With no periods the recordset is closed and the euro pass
        ' runs directly.
        If rrcd20.EOF = False Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()
        Else
            rrcd20.Close()
            GoTo fine
        End If

        ' Stringa is cleared when the first period returned starts in January.
        If DateAndTime.Month(rrcd20.Fields("Inizio").Value) = 1 Then
            Stringa = ""
        End If
        Do Until rrcd20.EOF
            ldc_tasso = rrcd20.Fields("Tasso").Value
            ldt_data_inizio = rrcd20.Fields("Inizio").Value
            ' Cross rate: the currency's own rate divided by the report currency's rate at the
            ' period start. For example, Tasso 1.10 and report rate 0.88 give 1 / 0.88 * 1.10 =
            ' 1.25.
            TassoTrova = TassoInforEuro(Sio, ldt_data_inizio)
            ldt_cambio = 1 / TassoTrova
            ldt_tasso = ldt_cambio * ldc_tasso
            If IsNt(ldt_tasso) Then ldt_tasso = 1
            ldt_inforEuro = ldt_tasso
            ' The rate is carried as an integer scaled by 1000000, so it goes into the SQL with no
            ' decimal separator. Int truncates past six decimals: 1.25 becomes 1250000, and
            ' round(importoprelievi * 1000000 / 1250000, 2) turns 125 into 100.00.
            ldt_tasso = Int(ldt_inforEuro * 1000000)
            ' Fills report amounts for this currency's rows in the period: withdrawals go to
            ' AvereRendiconto, deposits to DareRendiconto, and TassoCambio temporarily receives
            ' the scaled integer.
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & " AvereRendiconto = round(importoprelievi * 1000000/ " & " (" & ldt_tasso & "), 2),"
            sql = sql & vbCrLf & " DareRendiconto = round(importodepositi * 1000000/ " & " (" & ldt_tasso & "), 2)"
            sql = sql & vbCrLf & ", TassoCambio = " & ldt_tasso
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
            ' When S_Unione is set, Stringa_Unione is appended inside the project parentheses,
            ' widening which projects match.
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ") and ( "
            ' Date column tested against the period: the invoice date when Check2 is checked, else
            ' DataReport or datatransazione depending on DataRep. The second update below repeats
            ' the same choice so that both statements hit the same rows.
            If Check2.CheckState = CheckState.Checked Then
                ''Testo la data di Fattura
                sql = sql & vbCrLf & " datafattura "

            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione "
                Else
                    sql = sql & vbCrLf & " DataReport "
                End If
            End If

            Dim Data1 As Date
            Data1 = rrcd20.Fields("Inizio").Value
            Dim Data2 As Date
            Data2 = rrcd20.Fields("Fine").Value

            sql = sql & vbCrLf & " between " & StringaData(Data1)
            sql = sql & vbCrLf & " AND " & StringaData(Data2)
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " and (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            cn.Execute(sql)

            ' Scales TassoCambio back down (1250000 becomes 1.25) on exactly the rows the previous
            ' update changed; if the two filters differed, some rows would keep the scaled value.
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & " TassoCambio = TassoCambio /1000000"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ") and ( "
            If Check2.CheckState = CheckState.Checked Then
                ''Testo la data di Fattura
                sql = sql & vbCrLf & " datafattura "

            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione "
                Else
                    sql = sql & vbCrLf & " DataReport "
                End If
            End If

            Data1 = rrcd20.Fields("Inizio").Value
            Data2 = rrcd20.Fields("Fine").Value

            sql = sql & vbCrLf & " between " & StringaData(Data1)
            sql = sql & vbCrLf & " AND " & StringaData(Data2)
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " and (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            cn.Execute(sql)

            ' Clamped because the accumulated rounded steps can exceed Maximum, which
            ' ProgressBar.Value would reject.
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > ProgressBar1.Maximum Then
                Passo_attuale = ProgressBar1.Maximum
            End If
            ProgressBar1.Value = Passo_attuale
            rrcd20.MoveNext()
        Loop
        On Error GoTo canc_err
        rrcd20.Close()
' Euro pass: rows already in euro (idValuta 1001) are converted with the inverse of the report
' currency's rate, one calendar month at a time.
fine:
        ''  Gestione Euro=Cambi inForeuro


        sql = "Select "
        ' Grouping by project id yields at most one row. It only tells whether the project has
        ' euro entries dated between its start and today; with none, the pass is skipped.
        sql = sql & vbCrLf & " partitadoppia.IDprogettorendiconto as IDprogettorendiconto from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & ")   "
        sql = sql & vbCrLf & " and idValuta = " & 1001 '' EURO IDValuta
        sql = sql & vbCrLf & " and "
        If DataRep Then
            sql = sql & vbCrLf & " DataReport "
        Else
            sql = sql & vbCrLf & " datatransazione "
        End If
        sql = sql & vbCrLf & " between " & StringaData(F_DateStart(Id_Progetto))
        sql = sql & " and " & StringaData((Today))

        sql = sql & vbCrLf & " group by partitadoppia.IDprogettorendiconto  "

        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0
        If rrcd20.EOF = False Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()
        Else
            Close_rrcd()
            GoTo fine_2
        End If

        Do Until rrcd20.EOF
            On Error GoTo canc_err
            Dim DataElab As Date
            Dim DataElabFine As Date
            DataElab = F_DateStart(Id_Progetto)
            ' DateSerial with day 0 gives the last day of the previous month, so this is the end
            ' of the start month. A start on day 15 of month 3 gives a first window from day 15 to
            ' day 31 of month 3.
            DataElabFine = DateSerial(Year(DataElab), Month(DataElab) + 1, 0)
            Do Until DataElab > Today
                ldc_tasso = 1
                Sio = F_ValutaIso(F_ValutaReport(Id_Progetto))
                ' The rate is looked up for the first day of each window, so a whole month uses a
                ' single rate. Euro amounts are divided by 1 / rate: rate 0.88 gives 1.136364,
                ' scaled and rounded to 1136364.
                TassoTrova = TassoInforEuro(Sio, DataElab)
                ldt_inforEuro = TassoTrova
                ldt_inforEuro = 1 / ldt_inforEuro
                ldc_tasso = ldc_tasso * ldt_inforEuro
                If IsNt(ldc_tasso) Then ldc_tasso = 1
                ldc_tasso = Int(Math.Round(ldc_tasso * 1000000, 0))
                sql = " Update " & NomeContabilità & " set  "
                ' Source amounts are Europrelievi and eurodepositi, which
                ' Compute_Accounting_InforEuro filled earlier in the run; 100.00 euro divided by
                ' 1136364 / 1000000 gives 88.00.
                sql = sql & vbCrLf & " AvereRendiconto = round(Europrelievi * 1000000/ " & " (" & ldc_tasso & "), 2),"
                sql = sql & vbCrLf & " DareRendiconto = round(eurodepositi * 1000000/ " & " (" & ldc_tasso & "), 2)"
                sql = sql & vbCrLf & ", TassoCambio = " & ldc_tasso
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " ( idprogettorendiconto = " & rrcd20.Fields("idprogettorendiconto").Value
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and ( "
                If Check2.CheckState = CheckState.Checked Then
                    ''Testo la data di Fattura
                    sql = sql & vbCrLf & " datafattura "

                Else
                    If DataRep = False Then
                        sql = sql & vbCrLf & " datatransazione "
                    Else
                        sql = sql & vbCrLf & " DataReport "
                    End If
                End If

                sql = sql & vbCrLf & " between " & StringaData(DataElab)
                sql = sql & vbCrLf & " AND " & StringaData(DataElabFine)


                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "(idValuta = " & 1001 & ")"
                EseguiSqlComm(sql)

                ' Returns TassoCambio to 1.136364. Besides the month window, it also requires the
                ' DataReport or datatransazione date to fall between the project start and today.
                sql = " Update " & NomeContabilità & " set  "
                sql = sql & vbCrLf & " TassoCambio = TassoCambio/1000000"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
                sql = sql & vbCrLf & " and "

                sql = sql & vbCrLf & " ( idprogettorendiconto = " & rrcd20.Fields("idprogettorendiconto").Value
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and ( "
                If Check2.CheckState = CheckState.Checked Then
                    ''Testo la data di Fattura
                    sql = sql & vbCrLf & " datafattura "

                Else
                    If DataRep = False Then
                        sql = sql & vbCrLf & " datatransazione "
                    Else
                        sql = sql & vbCrLf & " DataReport "
                    End If
                End If

                sql = sql & vbCrLf & " between " & StringaData(DataElab)
                sql = sql & vbCrLf & " AND " & StringaData(DataElabFine)

                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and ("
                If DataRep Then
                    sql = sql & vbCrLf & " DataReport "
                Else
                    sql = sql & vbCrLf & " datatransazione "
                End If
                sql = sql & vbCrLf & " between " & StringaData(F_DateStart(Id_Progetto))
                sql = sql & " and " & StringaData((Today))
                sql = sql & vbCrLf & ") and "

                sql = sql & vbCrLf & "(idValuta = " & 1001 & ")"
                EseguiSqlComm(sql)
                ' The next window starts on the first of the following month and ends on its last
                ' day. DateSerial rolls month 13 into January of the next year, so the loop
                ' crosses year ends and stops once the window start passes today.
                DataElab = DateSerial(Year(DataElabFine), Month(DataElabFine) + 1, 1)
                DataElabFine = DateSerial(Year(DataElab), Month(DataElab) + 1, 0)
            Loop
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > ProgressBar1.Maximum Then
                Passo_attuale = ProgressBar1.Maximum
            End If
            ProgressBar1.Value = Passo_attuale
            rrcd20.MoveNext()

        Loop
' Shared exit: restores the cursor, hides the bar and closes the shared recordset.
fine_2:
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        On Error GoTo canc_err
        Close_rrcd()
        Exit Sub
        Resume fine_2
' Any runtime error shows its text and resumes at the next statement, so a failing update is
' skipped and the loop goes on.
canc_err:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Fills the euro columns of PartitaDoppia from each InforEuro rate period of the currencies
    ''' the project uses, and, when the report currency is the euro, the report columns too. Entries
    ''' flagged Definito or SezIva, or dated on or before LaDataDef, keep their euro amounts.
    ''' </summary>
    Private Sub Compute_Accounting_InforEuro()
        Dim ldc_tasso As Double
        Dim DataInizioElabClient As String
        ' Start boundary returned already formatted for SQL; it is concatenated as is, unlike the
        ' dates passed through StringaData.
        DataInizioElabClient = DataStartElaborazioneCambi()
        ProgressBar1.Visible = True
        ''  Gestione Cambi Operativi inForeuro

        sql = "SELECT     "
        sql = sql & vbCrLf & " IsoValuta, "
        sql = sql & vbCrLf & " Inizio, "
        sql = sql & vbCrLf & " Fine, "
        sql = sql & vbCrLf & " id as IdValuta, "
        sql = sql & vbCrLf & " Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiInfoEuro "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute  "
        sql = sql & vbCrLf & " ON CambiInfoEuro.IsoValuta = valute.Descrizione "
        ' Keeps only currencies that appear in the project's entries; for project 10000001 those
        ' entries must also belong to the branch in Id_sede.
        sql = sql & vbCrLf & " Where exists"
        sql = sql & vbCrLf & " (select idValuta from partitadoppia "
        sql = sql & vbCrLf & " where idValuta=valute.id "
        If Id_Progetto = 10000001 Then
            sql = sql & vbCrLf & " and (IdSedeCompetenza =" & Id_sede & ")"
        Else
        End If
        sql = sql & vbCrLf & " and idprogettorendiconto =" & Id_Progetto & ")"

        ' Periods must start after the client's processing start date, or, with the invoice-date
        ' option on, after the value MaggioreStringaData returns for the project's accounting
        ' start.
        If Not Check2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & DataInizioElabClient
            sql = sql & vbCrLf & ")"

        Else
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & MaggioreStringaData(F_DateStartContab(Id_Progetto))
            sql = sql & vbCrLf & ")"
        End If

        If Not Check2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " inizio > " & DataInizioElabClient
        Else
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " inizio > " & MaggioreStringaData(F_DateStartContab(Id_Progetto))
        End If
        sql = sql & vbCrLf & " ORDER BY CambiInfoEuro.IsoValuta, CambiInfoEuro.Inizio"
        On Error GoTo canc_err2

        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0
        ' With no rows, Passi stays 0 and the loop body never runs.
        If rrcd20.EOF = False Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()
        End If
        Do Until rrcd20.EOF
            ldc_tasso = rrcd20.Fields("Tasso").Value
            If IsNt(ldc_tasso) Then ldc_tasso = 1
            ' Rate scaled to a rounded integer: Tasso 1.0842 becomes 1084200. Then eurodepositi =
            ' round(importodepositi * 1000000 / 1084200, 2) turns 108.42 into 100.00, and
            ' tassocambio = round(1084200 / 1000000.0, 4) stores 1.0842.
            ldc_tasso = Int(Math.Round(ldc_tasso * 1000000, 0))
            Dim ldt_data_inizio As Date
            Dim ldt_Data_fine As Date
            ldt_data_inizio = rrcd20.Fields("Inizio").Value
            ldt_Data_fine = rrcd20.Fields("Fine").Value
            ' Deposits and withdrawals are converted by two separate updates that share the same
            ' filter.
            sql = " update PartitaDoppia set  "
            sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & ldc_tasso & ", 2)"
            sql = sql & vbCrLf & ", tassocambio = round(" & ldc_tasso & "/1000000.0, 4)"

            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
            If Id_Progetto = 10000001 Then
                sql = sql & vbCrLf & " and (IdSedeCompetenza =" & Id_sede & ")"
            Else
            End If
            ' Only entries dated after LaDataDef are recalculated.
            sql = sql & vbCrLf & " and (datatransazione > " & StringaData(LaDataDef) & ") "
            sql = sql & vbCrLf & " and ( "
            ' Date column matched to the period: the invoice date with Check2, else DataReport
            ' when Option51 is checked, else datatransazione.
            If Check2.CheckState = CheckState.Checked Then
                ''Testo la data di Fattura
                sql = sql & vbCrLf & " datafattura"


            Else
                If Option51.Checked Then
                    sql = sql & vbCrLf & " DataReport"
                Else
                    sql = sql & vbCrLf & " datatransazione"
                End If
            End If
            sql = sql & vbCrLf & " between " & StringaData(ldt_data_inizio)
            sql = sql & vbCrLf & " AND " & StringaData(ldt_Data_fine)
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "(idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            EseguiSqlComm(sql)
            sql = " update PartitaDoppia set  "
            sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & ldc_tasso & ", 2)"
            sql = sql & vbCrLf & ", tassocambio = round(" & ldc_tasso & "/1000000.0, 4)"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
            sql = sql & vbCrLf & " and  "
            sql = sql & " ( idprogettorendiconto = " & Id_Progetto & ") "
            If Id_Progetto = 10000001 Then
                sql = sql & vbCrLf & " and (IdSedeCompetenza =" & Id_sede & ")"
            Else
            End If
            sql = sql & vbCrLf & " and (datatransazione > " & StringaData(LaDataDef) & ") "
            sql = sql & vbCrLf & " and ( "
            If Check2.CheckState = CheckState.Checked Then
                ''Testo la data di Fattura
                sql = sql & vbCrLf & " datafattura"
            Else
                If Option51.Checked Then
                    sql = sql & vbCrLf & " DataReport"
                Else
                    sql = sql & vbCrLf & " datatransazione"
                End If
            End If
            sql = sql & vbCrLf & " between " & StringaData(ldt_data_inizio)
            sql = sql & vbCrLf & " AND " & StringaData(ldt_Data_fine)
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "(idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            EseguiSqlComm(sql)
            ' With a euro report currency, the euro amounts are also the report amounts.
            ' AvereRendiconto and DareRendiconto are filled at the same rate and IsoValuta is set
            ' to Euro; here only ReportLocked rows are excluded, not Definito or SezIva ones.
            If F_ValutaReport(Id_Progetto) = 1001 Then
                sql = " update PartitaDoppia set  "
                sql = sql & vbCrLf & " avererendiconto = round(importoprelievi * 1000000/ " & ldc_tasso & ", 2),"
                sql = sql & vbCrLf & " darerendiconto  = round(importodepositi * 1000000/ " & ldc_tasso & ", 2)"
                sql = sql & vbCrLf & ", IsoValuta = '" & "Euro" & "'"

                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
                sql = sql & vbCrLf & " and  "
                sql = sql & " ( idprogettorendiconto = " & Id_Progetto & ") "
                If Id_Progetto = 10000001 Then
                    sql = sql & vbCrLf & " and (IdSedeCompetenza =" & Id_sede & ")"
                Else
                End If
                sql = sql & vbCrLf & " and ( "
                If Check2.CheckState = CheckState.Checked Then
                    ''Testo la data di Fattura
                    sql = sql & vbCrLf & " datafattura "


                Else
                    If Option51.Checked Then
                        sql = sql & vbCrLf & " DataReport "
                    Else
                        sql = sql & vbCrLf & " datatransazione "
                    End If
                End If
                ldt_data_inizio = rrcd20.Fields("Inizio").Value
                ldt_Data_fine = rrcd20.Fields("Fine").Value
                sql = sql & vbCrLf & " between " & StringaData(ldt_data_inizio)
                sql = sql & vbCrLf & " AND " & StringaData(ldt_Data_fine)
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "(idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
                On Error GoTo canc_err2
                EseguiSqlComm(sql)
            End If

            ' Same progress stepping and clamp as in ConvertInCurrencyFromEuro.
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > ProgressBar1.Maximum Then
                Passo_attuale = ProgressBar1.Maximum
            End If
            ProgressBar1.Value = Passo_attuale


            rrcd20.MoveNext()
        Loop
        ProgressBar1.Visible = False

' Normal completion falls into this label, so the shared recordset is closed on the success path
' as well.
canc_err:
        Close_rrcd()

        Exit Sub
        Resume canc_err
' Errors show their text and resume at the next statement, so a failed update does not stop later
' periods.
canc_err2:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the whole conversion for the selected project. Order matters: the invoice-date fill,
    ''' then euro amounts, then the balance check and the move of amounts to euro. Only for a
    ''' non-euro report currency does the cross conversion follow, and it needs the NomeContabilità
    ''' and DataRep values set here.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Id_Progetto) Then Exit Sub
        ' Project 10000001 cannot run without a branch, so focus goes to the branch picker;
        ' projects with a higher id run with branch 0.
        If Id_Progetto = 10000001 And IsNt(C_Sede) Then
            DCSede.Focus()
            Exit Sub
        Else
            If Id_Progetto > 10000001 Then C_Sede = 0
        End If
        Dim mDataNoBil As Date
        Dim mDataSiBil As Date

        If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' Id_sede is the shared branch filter read by Compute_Accounting_InforEuro; it is reset to
        ' 0 at the end.
        Id_sede = C_Sede
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ProgressBar1.Visible = True
        AggiornaDataFatturaNull()
        On Error GoTo canc_err
        Compute_Accounting_InforEuro()
        mDataNoBil = F_DataEsercizio()

        ' The check window runs from the fiscal-year date to 31 December five years later; a date
        ' in year Y gives 31 December of Y+5.
        mDataSiBil = DateSerial(Year(mDataNoBil) + 5, 12, 31)

        Dim TestoLock As Boolean = False
        ' TestoLock is passed to ControllaQuadratura and is True only when the report-date option
        ' is chosen.
        If Option51.Checked Then
            TestoLock = True
        End If
        ControllaQuadratura(mDataNoBil, mDataSiBil, C_Sede, Id_Progetto, 0, TestoLock, 0, 0)
        Dim Lavuta As Double = F_ValutaReport(Id_Progetto)
        GiraImportiInEuroPrimaDiBil(Id_Progetto, Lavuta)

        If Lavuta <> 1001 Then
            ' ConvertInCurrencyFromEuro builds its updates on this table name, so it must be set
            ' before that call.
            NomeContabilità = "Partitadoppia"
            ' DataRep follows the date option: True with Option51 checked, False otherwise.
            If Option51.Checked Then
                DataRep = True
            Else
                DataRep = False
            End If

            On Error GoTo canc_err
            ' Today is read once so that every step below uses the same end date.
            Dim LaDataPerRipartire As Date = Today
            GiraImportiInValutaDiRendicontazione(F_DateStart(Id_Progetto), LaDataPerRipartire, (Check2.CheckState), DataRep, Id_Progetto, Lavuta)
            ConvertInCurrencyFromEuro()
            CheckDifference(F_DateStart(Id_Progetto), LaDataPerRipartire, (Check2.CheckState), DataRep, Id_Progetto)
            ' Stamps isoValuta with the value F_ValutaReport returns on the project's rows in the
            ' window. The date column follows DataRep only, not the invoice-date option.
            sql = " update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & " isoValuta='" & F_ValutaReport(Id_Progetto) & "'"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & Id_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ") and ( "
            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione "
            Else
                sql = sql & vbCrLf & " DataReport "
            End If

            sql = sql & vbCrLf & " between " & StringaData(F_DateStart(Id_Progetto))
            sql = sql & vbCrLf & " AND " & StringaData(LaDataPerRipartire)
            sql = sql & vbCrLf & ") "

            EseguiSqlComm(sql)
        End If
        ProgressBar1.Visible = False
        Close_rrcd()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Id_sede = 0
        Exit Sub
' Errors show their text and resume at the next statement, so later steps still run and the cursor
' is restored.
canc_err:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub


    Private Sub Cambi_ApplicaInforEuro_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()
    End Sub

    ''' <summary>
    ''' A committed selection sets the shared Id_Progetto. Project 10000001 needs a branch next;
    ''' other projects clear C_Sede and move focus to Apply.
    ''' </summary>
    Private Sub DcProgettoL1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL1.SelectionChangeCommitted

        If DcProgettoL1.SelectedValue Is Nothing Then Exit Sub

        Id_Progetto = DcProgettoL1.SelectedValue
        DcProgettoL1.Text = DcProgettoL1.GetItemText(DcProgettoL1.SelectedItem)

        If Id_Progetto = 10000001 Then
            DCSede.Focus()
        Else
            C_Sede = 0
            Command1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Shows the current project's short title and selects all of it, so typing replaces it.
    ''' </summary>
    Private Sub DcProgettoL1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL1.Enter
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        DcProgettoL1.Select(0, Len(DcProgettoL1.Text))
    End Sub
    Private Sub DcProgettoL1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL1.KeyPress
        ' Enter (13) or Tab (9) is swallowed and moves focus the same way as a committed
        ' selection.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Id_Progetto = 10000001 Then
                DCSede.Focus()
            Else
                C_Sede = 0
                Command1.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the project list ordered by short title, then shows the current project; a failed
    ''' lookup is ignored.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")
        On Error Resume Next
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
    End Sub
    ''' <summary>
    ''' Labels are translated before the project and branch lists are loaded.
    ''' </summary>
    Private Sub Cambi_ApplicaInforEuro_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormCambi_ApplicaInforEuro()
        CaricaDcProgettiL()
        If Not IsNt(Id_Progetto) Then

            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

        End If
        CaricaDcSedi()

    End Sub

    ''' <summary>
    ''' Checking the invoice-date box calls E_UpdateDataFattura; unchecking it does nothing here.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        If Check2.CheckState = CheckState.Checked Then
            E_UpdateDataFattura()
        End If
    End Sub


    ''' <summary>
    ''' Option50 and Option51 are kept mutually exclusive by hand: checking one unchecks the other.
    ''' </summary>
    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        If eventSender.Checked Then
            If Option50.Checked = True Then
                Option51.Checked = False
            End If
        End If

    End Sub

    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked = True Then
                Option50.Checked = False
            End If
        End If

    End Sub

    Private Sub ProgressBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgressBar1.Click

    End Sub

    ''' <summary>
    ''' Lists only branches that appear as IdSedeCompetenza on ledger entries, then shows the
    ''' current branch's city; errors are ignored.
    ''' </summary>
    Private Sub CaricaDcSedi()
        On Error Resume Next
        If IsNt(C_Sede) Then C_Sede = 0
        sql = "SELECT E.idsede, città From elencosedi E "
        sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA p ON "
        sql = sql & vbCrLf & " P.IDSEDECOMPETENZA "
        sql = sql & vbCrLf & " = E.IDSEDE GROUP BY E.idsede, città ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub
    ''' <summary>
    ''' Stores the chosen branch in C_Sede, shows its city and, once it is set, moves focus to
    ''' Apply.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub

        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If IsNt(C_Sede) Then C_Sede = 0
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        If Not IsNt(C_Sede) Then
            Command1.Focus()
            Exit Sub
        End If

    End Sub

    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        If IsNt(C_Sede) Then C_Sede = 0

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DCSede.Select(0, Len(DCSede.Text))
    End Sub

    ''' <summary>
    ''' Enter or Tab shows the current branch's city again and moves to Apply when a branch is set.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_Sede) Then C_Sede = 0
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            If Not IsNt(C_Sede) Then
                Command1.Focus()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets label texts by Id_LinguaClient; any code not listed gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormCambi_ApplicaInforEuro()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me.Label1.Text = "Project"
                Me.Label2.Text = "Branch"
                Me.Label23.Text = "Use Doc. Date"
                Me.Label25.Text = "Conversion in € - InforEuro"
                Me.Option50.Text = "Use Summary Date"
                Me.Option51.Text = "Use Report Date"
            Case "ES"
                Me.Label1.Text = "Proyecto"
                Me.Label2.Text = "Rama"
                Me.Label23.Text = "Utilice Documento Fecha"
                Me.Label25.Text = "Conversión en € - InforEuro"
                Me.Option50.Text = "Uso Fecha Balance"
                Me.Option51.Text = "Usar Fecha de informe"
            Case "PO"
                Me.Label1.Text = "Projeto"
                Me.Label2.Text = "Filial"
                Me.Label23.Text = "Use Document Data"
                Me.Label25.Text = "Conversão para € - InforEuro"
                Me.Option50.Text = "Use Data Balanço"
                Me.Option51.Text = "Use data relatório"
            Case "FR"
                Me.Label1.Text = "Projet"
                Me.Label2.Text = "Branche"
                Me.Label23.Text = "Utilisez Document Date"
                Me.Label25.Text = "Conversion en € - InforEuro"
                Me.Option50.Text = "Utiliser la date Bilan"
                Me.Option51.Text = "Utilisation date de Rapport"
            Case Else
                Me.Label1.Text = "Progetto"
                Me.Label2.Text = "Sede"
                Me.Label23.Text = "Usa Data Documento"
                Me.Label25.Text = "Conversione in € - InforEuro"
                Me.Option50.Text = "Usa Data Bilancio"
                Me.Option51.Text = "Usa Data Report"
        End Select
    End Sub

    ''' <summary>
    ''' Drops the two per-machine work tables suffixed with NomePc. Errors are ignored, so closing
    ''' goes on when a table does not exist.
    ''' </summary>
    Private Sub Cambi_ApplicaInforEuro_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        On Error Resume Next
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc
        cn.Execute(sql)

        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)

    End Sub
End Class
