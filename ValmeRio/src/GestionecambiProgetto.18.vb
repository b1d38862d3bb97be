' Collects receipts for one project from the NomeContabilità ledger and then applies each one's
' exchange rate back to the ledger lines it came from. CaricaEntrateFifo groups ledger lines into
' receipts and appends them, each with a derived rate Tasso, to the Entrate table suffixed with
' NomePc. ConvertEntrateFifo then walks that table and writes euro amounts, the rate and an ISO
' currency code onto every ledger line sharing a row's numerotransazione and idsede. Both use the
' module-level connection cn, the sql string, the recordsets rrcd0 and rrcd1 and the progress
' counters P, PP, P1 and PP1. Conversion reads the Entrate, entrateeuro and Tasso values the
' loader writes, so loading runs first.
Imports ADODB


Partial Module GestionecambiProgetto

    ''' <summary>
    ''' Appends one row to the Entrate table for each grouped ledger receipt of project C_Progetto.
    ''' Option5 picks DataReport instead of datatransazione as the date, and Def keeps only definito
    ''' lines.
    ''' </summary>
    Public Sub CaricaEntrateFifo( _
   ByRef DataInizio As Date, _
   ByRef DataFine As Date, _
   ByRef Check2 As Boolean, _
    ByRef Option5 As Boolean, _
   ByRef C_Progetto As Double, _
   ByRef C_Valuta As Double, _
   ByRef Def As Boolean)

        Dim rs As recordset

        ' On any error the message is shown and execution resumes at the following statement, so
        ' one failing row does not stop the loop but may leave that row partly filled.
        On Error GoTo Gest_Err
        ' Flags every row already in the table before this run appends new ones.
        sql = "update Entrate" & NomePc & " set fatto = 1"
        cn.Execute(sql)

        ' rrcd1 holds the whole target table open so the loop can AddNew into it.
        rrcd1.Open("Entrate" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rs = rrcd0
        '--------------------------------------------------------------

        sql = "Select "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        ' The date column chosen here must match the GROUP BY, the WHERE test and the copy into
        ' "data" below, since the query only selects columns it groups by.
        If Option5 = True Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "

        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        End If
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdOrigine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazioneTemp, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".definito,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
        ' Ledger lines that agree on every grouped column collapse into one receipt whose amounts
        ' are summed.
        sql = sql & vbCrLf & " SUM(" & NomeContabilità & ".ImportoDepositi) as Importodepositi,"
        sql = sql & vbCrLf & " sum( " & NomeContabilità & ".ImportoPrelievi) AS ImportoPrelievi,"
        sql = sql & vbCrLf & " SUM(" & NomeContabilità & ".EuroDepositi) as eurodepositi,"
        sql = sql & vbCrLf & " sum(" & NomeContabilità & ".EuroPrelievi) AS EuroPrelievi"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " " & NomeContabilità & " "
        sql = sql & vbCrLf & " INNER JOIN conti ON " & NomeContabilità & ".IDConto = conti.IdConto"

        sql = sql & vbCrLf & " WHERE     "

        sql = sql & vbCrLf & " (" & NomeContabilità & ".IdProgettorendiconto =" & C_Progetto & ") "

        sql = sql & vbCrLf & " and "
        If Option5 = True Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport "
        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione "
        End If
        ' The comparison is strict, so lines dated exactly at the text MinoreStringaData builds
        ' from DataInizio are left out.
        sql = sql & vbCrLf & "  >  " & vbCrLf & MinoreStringaData(DataInizio)
        ' Only accounts whose IdGruppi starts with C.IV qualify, and single lines whose euro
        ' deposit plus withdrawal is zero are dropped before grouping.
        sql = sql & vbCrLf & " AND (conti.IdGruppi LIKE N'C.IV%')  and not (eurodepositi + europrelievi) = 0 "

        ' Skips ledger lines whose idorigine is already in the target table, so running again does
        ' not add the same receipt twice.
        sql = sql & vbCrLf & " AND not exists (Select idorigine from Entrate" & NomePc & " where idorigine = " & NomeContabilità & ".idorigine) "
        ' With Def set, lines whose definito is 0 or null are excluded.
        If Def = True Then
            sql = sql & vbCrLf & " AND (NOT (" & NomeContabilità & ".Definito = 0)) AND (NOT (" & NomeContabilità & ".Definito is null)) "
        End If


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        If Option5 = True Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "

        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        End If
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdOrigine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazioneTemp, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".numerotransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".definito,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta"
        ' A group survives only with IdValuta above 1001 and a positive total deposit, so groups
        ' made only of withdrawals never become receipts.
        sql = sql & vbCrLf & " Having (" & NomeContabilità & ".IdValuta > 1001)"
        sql = sql & vbCrLf & " and SUM(" & NomeContabilità & ".ImportoDepositi) > 0"
        ' Within each account the rows come in date order, then by currency.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        If Option5 = True Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "

        Else
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        End If
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta    "

        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Each bar advances by 100 / RecordCount per row; with 8 rows the step is 12.5. With no
        ' rows both steps stay 0 and the loop body never runs.
        P = 0 : PP = 0 : P1 = 0 : PP1 = 0
        If Not rs.EOF Then
            rs.MoveLast()
            P = 100 / CDbl(rs.RecordCount)
            P1 = 100 / CDbl(rs.RecordCount)
            rs.MoveFirst()
        End If
        ' When Gestione_BudgetTabUn is loaded no bar is touched, even if one of the other two
        ' forms is loaded as well.
        If IsLd("Gestione_BudgetTabUn") Then
        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If
        Do Until rs.EOF

            rrcd1.AddNew()
            If Option5 = False Then
                rrcd1.Fields("data").Value = rs("dataTransazione").Value
            Else
                rrcd1.Fields("data").Value = rs("DataReport").Value
            End If
            rrcd1.Fields("idorigine").Value = rs("idorigine").Value
            ' Defaults to 0 so a null NumeroTransazioneTemp still leaves a value.
            rrcd1.Fields("idoriginefifo").Value = 0
            If Not IsDBNull(rs("NumeroTransazioneTemp").Value) Then
                rrcd1.Fields("idoriginefifo").Value = rs("NumeroTransazioneTemp").Value
            End If
            rrcd1.Fields("numerotransazione").Value = rs("numerotransazione").Value
            rrcd1.Fields("idsede").Value = rs("idsede").Value
            rrcd1.Fields("definito").Value = rs("definito").Value
            rrcd1.Fields("IdValuta").Value = rs("IdValuta").Value
            rrcd1.Fields("idconto").Value = rs("idconto").Value
            rrcd1.Fields("Entrate").Value = rs("importodepositi").Value
            rrcd1.Fields("entrateeuro").Value = rs("eurodepositi").Value
            rrcd1.Fields("Uscite").Value = rs("importoprelievi").Value
            rrcd1.Fields("usciteeuro").Value = rs("europrelievi").Value
            ' Tasso is foreign amount over euro amount, rounded to 6 places: deposits 1100 and
            ' euro 1000 give 1.1. If IsNt holds for the euro total, Tasso is left unset.
            If Not IsNt(rs("eurodepositi").Value + rs("europrelievi").Value) Then
                rrcd1.Fields("Tasso").Value = Math.Round((rs("importodepositi").Value + rs("importoprelievi").Value) / (rs("eurodepositi").Value + rs("europrelievi").Value), 6)
            End If
            ' Residuals start at zero for every new receipt.
            rrcd1.Fields("Residuo").Value = 0
            rrcd1.Fields("ResiduoEuro").Value = 0
            rrcd1.Fields("Description").Value = rs("Description").Value

            Cn_rrcd1Update(rrcd1)
            PP = PP + P
            ' Past 10000 the counter restarts at one step instead of growing further.
            If PP > 10000 Then PP = P
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If
            PP1 = PP1 + P1
            If PP1 > 10000 Then PP1 = P1
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        rrcd1.Close()
        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' For every row of the Entrate table, updates the ledger lines sharing its numerotransazione
    ''' and idsede with euro amounts, the rate Tasso and the ISO code of C_Valuta.
    ''' </summary>
    Public Sub ConvertEntrateFifo( _
ByRef DataInizio As Date, _
ByRef DataFine As Date, _
ByRef Check2 As Boolean, _
ByRef Option5 As Boolean, _
ByRef C_Progetto As Double, _
ByRef C_Valuta As Double, _
ByRef Def As Boolean)

        Dim rs As recordset


        On Error GoTo Gest_Err
        rs = rrcd0
        ' The whole table is read, including rows flagged fatto by an earlier load, so previously
        ' converted receipts are processed again.
        rs.Open("entrate" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        P = 0 : PP = 0 : P1 = 0 : PP1 = 0
        If Not rs.EOF Then
            rs.MoveLast()
            ' Same step rule as the loader: 100 / RecordCount per row, and 0 with an empty table.
            P = 100 / CDbl(rs.RecordCount)
            P1 = 100 / CDbl(rs.RecordCount)
            rs.MoveFirst()
        End If
        If IsLd("Gestione_BudgetTabUn") Then
        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If
        Do Until rs.EOF
            ' numerotransazione and idsede are concatenated into the text unquoted, so both must
            ' be numeric.
            sql = "select * from " & NomeContabilità & " where"
            sql = sql & vbCrLf & " numerotransazione =" & rs.Fields("numerotransazione").Value
            sql = sql & vbCrLf & " and idsede =" & rs.Fields("idsede").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until rrcd1.EOF

                ' Every matched line gets the ISO code of C_Valuta, whatever its own currency.
                rrcd1.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(C_Valuta)
                If rrcd1.Fields("importodepositi").Value > 0 Then
                    ' The receipt's full euro amount is used when the line is definito or its
                    ' amount equals the receipt total. Otherwise the foreign amount is divided by the
                    ' rate and rounded to cents, so 500 at 1.1 gives 454.55.
                    If rrcd1.Fields("definito").Value Or rrcd1.Fields("importodepositi").Value = rs("Entrate").Value Then
                        rrcd1.Fields("Darerendiconto").Value = rs("entrateeuro").Value
                    Else

                        rrcd1.Fields("Darerendiconto").Value = Math.Round(rrcd1.Fields("importodepositi").Value / rs("Tasso").Value, 2)
                    End If
                ElseIf rrcd1.Fields("importoprelievi").Value > 0 Then
                    ' Withdrawal lines follow the same rule, compared against the receipt's
                    ' Entrate and falling back to its entrateeuro.
                    If rrcd1.Fields("definito").Value Or rrcd1.Fields("importoprelievi").Value = rs("Entrate").Value Then
                        rrcd1.Fields("AvereRendiconto").Value = rs("entrateeuro").Value
                    Else

                        rrcd1.Fields("AvereRendiconto").Value = Math.Round(rrcd1.Fields("importoprelievi").Value / rs("Tasso").Value, 2)
                    End If
                End If
                ' The rate is written on every matched line, including lines where neither amount
                ' is positive.
                rrcd1.Fields("TassoCambio").Value = rs("Tasso").Value
                ' Under a pessimistic lock ADO saves a record's edits when the cursor moves off
                ' it, so each line is stored here.
                rrcd1.MoveNext()
            Loop
            ' Runs once per receipt, after its last line has been visited.
            Cn_rrcd1Update(rrcd1)
            rrcd1.Close()
            ' Each bar advances by one step per receipt processed, not per ledger line.
            PP = PP + P
            If PP > 10000 Then PP = P
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If
            PP1 = PP1 + P1
            If PP1 > 10000 Then PP1 = P1
            If IsLd("Gestione_BudgetTabUn") Then
            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
            End If

            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
