' Builds a per-machine budget table (TabellaUn plus NomePc) from the PreparaStampaBudgetUn query,
' reshapes its periods into two columns, and copies the result into tabellaun on the cn_temp
' connection. InserisciInTabellaUn runs three passes in a fixed order. First it appends one row
' per query row, with realised and committed amounts from F_BudgetRealUn and F_BudgetImpUn. Then
' it rewrites each row so period 1 holds the total of the periods before the last requested one
' and period 2 holds that last period. Finally it copies every row to the temporary database. The
' recordsets rrcd0 and rrcd1, the counters Passi and posizione_attuale, and the progress bar of
' whichever report form IsLd finds loaded are shared by all three passes. A failing statement is
' skipped and the routine carries on.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Module QueryMae
    ''' <summary>
    ''' N_Interim is the number of periods to fill, and only the values 1 to 12 have any effect on
    ''' the period columns; DateArray and Option5 are only passed through to F_BudgetRealUn and
    ''' F_BudgetImpUn.
    ''' </summary>
    Public Sub InserisciInTabellaUn(ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef Option5 As Boolean)
        ' The Resume Next directive is replaced at once by the jump to L0, whose Resume Next
        ' continues at the statement after the one that failed, so a failing open, field access or
        ' Update is passed over and the rest of the routine still runs on whatever state is left.
        On Error Resume Next
        On Error GoTo L0

        ' The branches for gestione_budgettabun are empty, so with only that form loaded no bar is
        ' shown or moved.
        If IsLd("gestione_budgettabun") Then
        End If
        If IsLd("Gestione_BudgetReportAndSAL") Then
            ' Each loaded report form has its progress bar made visible before any row is read.
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
        End If

        ' Every row appended in the first pass comes from this query, read through rrcd0.
        sql = " SELECT "
        sql = sql & vbCrLf & " * FROM PreparaStampaBudgetUn "
        ' A keyset cursor is used so that RecordCount is known after MoveLast, which the step size
        ' below depends on.
        rrcd0.Open(sql, cn, adOpenKeyset, adLockPessimistic)


        With rrcd0
            ' The division by RecordCount is reached only for a non-empty result, so the count is
            ' at least 1 there; with no rows the append loop below simply does not run.
            If Not .EOF Then
                ' Moving to the last row and back to the first makes the full row count available
                ' while the loop still starts at the first row.
                .MoveLast()

                ' posizione_attuale is the bar position shared by all three passes, and each
                ' processed row advances it by Passi.
                posizione_attuale = 0

                ' Passi is the bar increment per row: the form's bar Maximum divided by the row
                ' count, or 10000 divided by the count when neither report form is loaded. With
                ' gestione_budgettabun loaded it keeps its previous value. Example: Maximum 5000
                ' over 40 rows gives 125 per row.
                If IsLd("gestione_budgettabun") Then
                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    Passi = Gestione_BudgetReportAndSAL.ProgressBar1.Maximum / .RecordCount
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Passi = Gestione_BudgetReportAndSALExtra.ProgressBar1.Maximum / .RecordCount
                Else
                    Passi = 10000 / .RecordCount
                End If

                .MoveFirst()
            End If
        End With

        'loggo elenco di tutti i progetti
        sql = "select * from  TabellaUn" & NomePc
        With rrcd1
            ' The target table name is built with NomePc. The keyset, pessimistic-lock cursor
            ' allows the AddNew and Update calls below.
            .Open(sql, cn, adOpenKeyset, adLockPessimistic)


            ' One new row is appended per query row. Rows already in the table are not removed
            ' here, so they are also processed by the later passes.
            Do While Not rrcd0.EOF

                .AddNew()
                ' The identifying, account and quota columns are copied as they stand from the
                ' current query row.
                .Fields!idprogetto.Value = rrcd0.Fields!idprogetto.Value
                .Fields("DataInizio").Value = rrcd0.Fields!DataInizio.Value
                .Fields("DataFine").Value = rrcd0.Fields!DataFine.Value
                .Fields("idconto").Value = rrcd0.Fields!idconto.Value

                .Fields("IdValuta").Value = rrcd0.Fields!IdValuta.Value
                .Fields("BudgetItem").Value = rrcd0.Fields!BudgetItem.Value
                .Fields("category").Value = rrcd0.Fields!category.Value
                .Fields("IdTipoConto").Value = rrcd0.Fields!IdTipoConto.Value
                .Fields("ContoReport").Value = rrcd0.Fields!ContoReport.Value
                .Fields("nomeconto").Value = rrcd0.Fields!nomeconto.Value

                .Fields("FirstBudgetApproved").Value = rrcd0.Fields("FirstBudgetApproved").Value

                .Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
                .Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
                .Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value


                .Fields("Revision").Value = rrcd0.Fields("Revision").Value
                .Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value

                ' Only periods 1 to N_Interim are filled. A value above 12 matches no Case and
                ' adds nothing, and 0 or less skips the loop, so this code leaves every period
                ' column unset.
                For i = 1 To N_Interim
                    Select Case i
                        Case 1
                            ' The period date and planned budget are copied straight from the
                            ' query; only the realised and committed columns are calculated.
                            .Fields("dataPerido1").Value = rrcd0.Fields("dataPerido1").Value
                            .Fields("Budget1").Value = rrcd0.Fields("Budget1").Value

                            ' F_BudgetRealUn gets the account of the row being written and the
                            ' zero-based period index i - 1, so period 1 asks for index 0. idconto
                            ' must already be assigned above, because it is read back from the new
                            ' row.
                            .Fields("BudgetRealizzato1").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            ' The committed amount is obtained the same way through F_BudgetImpUn,
                            ' with the same account, index and pass-through arguments.
                            .Fields("BudgetImpegnato1").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 2
                            ' Cases 2 to 12 repeat case 1 with the period number changed in every
                            ' column name and i - 1 as the index passed to both functions.
                            .Fields("dataPerido2").Value = rrcd0.Fields("dataPerido2").Value
                            .Fields("Budget2").Value = rrcd0.Fields("Budget2").Value

                            .Fields("BudgetRealizzato2").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato2").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 3
                            .Fields("dataPerido3").Value = rrcd0.Fields("dataPerido3").Value
                            .Fields("Budget3").Value = rrcd0.Fields("Budget3").Value

                            .Fields("BudgetRealizzato3").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato3").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 4
                            .Fields("dataPerido4").Value = rrcd0.Fields("dataPerido4").Value
                            .Fields("Budget4").Value = rrcd0.Fields("Budget4").Value

                            .Fields("BudgetRealizzato4").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato4").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 5
                            .Fields("dataPerido5").Value = rrcd0.Fields("dataPerido5").Value
                            .Fields("Budget5").Value = rrcd0.Fields("Budget5").Value

                            .Fields("BudgetRealizzato5").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato5").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 6
                            .Fields("dataPerido6").Value = rrcd0.Fields("dataPerido6").Value
                            .Fields("Budget6").Value = rrcd0.Fields("Budget6").Value

                            .Fields("BudgetRealizzato6").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato6").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 7
                            .Fields("dataPerido7").Value = rrcd0.Fields("dataPerido7").Value
                            .Fields("Budget7").Value = rrcd0.Fields("Budget7").Value

                            .Fields("BudgetRealizzato7").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato7").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 8
                            .Fields("dataPerido8").Value = rrcd0.Fields("dataPerido8").Value
                            .Fields("Budget8").Value = rrcd0.Fields("Budget8").Value

                            .Fields("BudgetRealizzato8").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato8").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 9
                            .Fields("dataPerido9").Value = rrcd0.Fields("dataPerido9").Value
                            .Fields("Budget9").Value = rrcd0.Fields("Budget9").Value

                            .Fields("BudgetRealizzato9").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato9").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 10
                            .Fields("dataPerido10").Value = rrcd0.Fields("dataPerido10").Value
                            .Fields("Budget10").Value = rrcd0.Fields("Budget10").Value

                            .Fields("BudgetRealizzato10").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato10").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        Case 11
                            .Fields("dataPerido11").Value = rrcd0.Fields("dataPerido11").Value
                            .Fields("Budget11").Value = rrcd0.Fields("Budget11").Value

                            .Fields("BudgetRealizzato11").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato11").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                        ' Case 12 is the highest period the columns provide, which caps the useful
                        ' range of N_Interim at 12.
                        Case 12
                            .Fields("dataPerido12").Value = rrcd0.Fields("dataPerido12").Value
                            .Fields("Budget12").Value = rrcd0.Fields("Budget12").Value

                            .Fields("BudgetRealizzato12").Value = F_BudgetRealUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                            .Fields("BudgetImpegnato12").Value = F_BudgetImpUn(.Fields("idconto").Value, i - 1, DateArray, Option5)

                    End Select

                Next i
                ' The contact and supplier columns are set to zero on every appended row; no code
                ' in this routine writes any other value into them.
                .Fields("idContatto").Value = 0
                .Fields("CostoFornitori").Value = 0

                .Fields("FornitoriPrecedente").Value = 0
                .Fields("FornitoriIncrementi").Value = 0
                .Fields("FornitoriDecrementi").Value = 0
                .Fields("FornitoriSaldo").Value = 0

                ' Update commits the row. If an assignment before it failed, the handler skipped
                ' that assignment and the row is saved without that value.
                .Update()


                If IsLd("gestione_budgettabun") Then

                End If
                ' These two checks are separate Ifs, so with both report forms loaded the shared
                ' posizione_attuale advances twice per row.
                If IsLd("Gestione_BudgetReportAndSAL") Then
                    ' When the next step would pass the bar Maximum, the position is reset to
                    ' Passi and then advanced, so the bar restarts at two steps instead of
                    ' overflowing. Example: Maximum 10000, Passi 3000 and position 9000 give
                    ' 12000, which exceeds 10000, so the position becomes 3000 + 3000 = 6000.
                    If Passi + posizione_attuale > (Gestione_BudgetReportAndSAL.ProgressBar1.Maximum) Then posizione_attuale = Passi
                    posizione_attuale = Passi + posizione_attuale
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = posizione_attuale
                End If
                If IsLd("Gestione_BudgetReportAndSALExtra") Then
                    If Passi + posizione_attuale > (Gestione_BudgetReportAndSALExtra.ProgressBar1.Maximum) Then posizione_attuale = Passi
                    posizione_attuale = Passi + posizione_attuale
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = posizione_attuale

                End If
                ' Advancing rrcd0 is what ends the loop, while rrcd1 stays on the row just
                ' appended.
                rrcd0.MoveNext()
            Loop
        End With
        ' Both recordsets are closed so that rrcd1 can be reopened on the whole table for the
        ' regrouping pass.
        rrcd0.Close()
        rrcd1.Close()
        With rrcd1
            ' Opening the table by name instead of through a SELECT loads every row of it,
            ' including rows that were there before the first pass.
            .Open("TabellaUn" & NomePc, cn, adOpenKeyset, adLockPessimistic)

            ' From here on the checks are chained with ElseIf, so at most one bar is shown and
            ' driven, unlike in the first pass.
            If IsLd("gestione_budgettabun") Then

            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Else

            End If

            ' The step size is recomputed from this table's own row count, and the position
            ' restarts at zero.
            If Not rrcd1.EOF Then
                rrcd1.MoveLast()

                posizione_attuale = 0
                If IsLd("gestione_budgettabun") Then
                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    ' This step divides by the row count, and each row advances the bar by one
                    ' step. Example: Maximum 10000 and 200 rows give 50 per row, so the pass ends
                    ' at 10000.
                    Passi = Gestione_BudgetReportAndSAL.ProgressBar1.Maximum / rrcd1.RecordCount
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Passi = Gestione_BudgetReportAndSALExtra.ProgressBar1.Maximum / rrcd1.RecordCount
                Else
                    ' Without a report form loaded the step is still computed from 10000, though
                    ' the loop below updates no bar in that case.
                    Passi = 10000 / rrcd1.RecordCount
                End If
                rrcd1.MoveFirst()


            End If

            ' Each row is rewritten in place. The committed columns are cleared, the periods are
            ' regrouped, and Update saves the row before moving to the next.
            While Not rrcd1.EOF

                ' All twelve committed amounts are set to zero before the regrouping, so every
                ' BudgetImpegnato column, including the sums written below, ends this pass at
                ' zero.
                .Fields("BudgetImpegnato1").Value = 0
                .Fields("BudgetImpegnato2").Value = 0
                .Fields("BudgetImpegnato3").Value = 0
                .Fields("BudgetImpegnato4").Value = 0
                .Fields("BudgetImpegnato5").Value = 0
                .Fields("BudgetImpegnato6").Value = 0
                .Fields("BudgetImpegnato7").Value = 0
                .Fields("BudgetImpegnato8").Value = 0
                .Fields("BudgetImpegnato9").Value = 0
                .Fields("BudgetImpegnato10").Value = 0
                .Fields("BudgetImpegnato11").Value = 0
                .Fields("BudgetImpegnato12").Value = 0

                ' The regrouping turns N_Interim periods into two. Period 1 becomes the total of
                ' every earlier period, dated with the last earlier period, and period 2 becomes
                ' period N_Interim. Example: N_Interim 4 with budgets 100, 200, 300 and 400 gives
                ' Budget1 = 600 dated dataPerido3 and Budget2 = 400 dated dataPerido4. Columns 3
                ' to 12 keep their values. N_Interim 1, or above 12, matches no Case, so the row
                ' only loses its committed amounts.
                Select Case N_Interim
                    ' With two periods the layout already fits, so each column is assigned its own
                    ' value and the row's periods stay as they are.
                    Case 2
                        .Fields("dataPerido1").Value = .Fields("dataPerido1").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value


                        .Fields("dataPerido2").Value = .Fields("dataPerido2").Value
                        .Fields("Budget2").Value = .Fields("Budget2").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato2").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato2").Value

                    ' Period 1 must be summed before period 2 is overwritten, because the sum
                    ' reads the old Budget2, BudgetRealizzato2 and BudgetImpegnato2; reversing the
                    ' two groups would add period 3 into the total.
                    Case 3
                        .Fields("dataPerido1").Value = .Fields("dataPerido2").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value

                        ' Period 2 takes over the date and amounts of the last requested period,
                        ' here period 3.
                        .Fields("dataPerido2").Value = .Fields("dataPerido3").Value
                        .Fields("Budget2").Value = .Fields("Budget3").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato3").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato3").Value

                    ' Each later case widens the total by one more period. The date of period 1
                    ' comes from the period just before N_Interim, and period 2 comes from period
                    ' N_Interim.
                    Case 4
                        .Fields("dataPerido1").Value = .Fields("dataPerido3").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido4").Value
                        .Fields("Budget2").Value = .Fields("Budget4").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato4").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato4").Value

                    Case 5
                        .Fields("dataPerido1").Value = .Fields("dataPerido4").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value


                        .Fields("dataPerido2").Value = .Fields("dataPerido5").Value
                        .Fields("Budget2").Value = .Fields("Budget5").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato5").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato5").Value

                    Case 6
                        .Fields("dataPerido1").Value = .Fields("dataPerido5").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido6").Value
                        .Fields("Budget2").Value = .Fields("Budget6").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato6").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato6").Value

                    Case 7
                        .Fields("dataPerido1").Value = .Fields("dataPerido6").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido7").Value
                        .Fields("Budget2").Value = .Fields("Budget7").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato7").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato7").Value

                    Case 8
                        .Fields("dataPerido1").Value = .Fields("dataPerido7").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value + .Fields("Budget7").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value + .Fields("BudgetRealizzato7").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value + .Fields("BudgetImpegnato7").Value


                        .Fields("dataPerido2").Value = .Fields("dataPerido8").Value
                        .Fields("Budget2").Value = .Fields("Budget8").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato8").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato8").Value


                    Case 9
                        .Fields("dataPerido1").Value = .Fields("dataPerido8").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value + .Fields("Budget7").Value + .Fields("Budget8").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value + .Fields("BudgetRealizzato7").Value + .Fields("BudgetRealizzato8").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value + .Fields("BudgetImpegnato7").Value + .Fields("BudgetImpegnato8").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido9").Value
                        .Fields("Budget2").Value = .Fields("Budget9").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato9").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato9").Value

                    Case 10
                        .Fields("dataPerido1").Value = .Fields("dataPerido9").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value + .Fields("Budget7").Value + .Fields("Budget8").Value + .Fields("Budget9").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value + .Fields("BudgetRealizzato7").Value + .Fields("BudgetRealizzato8").Value + .Fields("BudgetRealizzato9").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value + .Fields("BudgetImpegnato7").Value + .Fields("BudgetImpegnato8").Value + .Fields("BudgetImpegnato9").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido10").Value
                        .Fields("Budget2").Value = .Fields("Budget10").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato10").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato10").Value


                    Case 11
                        .Fields("dataPerido1").Value = .Fields("dataPerido10").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value + .Fields("Budget7").Value + .Fields("Budget8").Value + .Fields("Budget9").Value + .Fields("Budget10").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value + .Fields("BudgetRealizzato7").Value + .Fields("BudgetRealizzato8").Value + .Fields("BudgetRealizzato9").Value + .Fields("BudgetRealizzato10").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value + .Fields("BudgetImpegnato7").Value + .Fields("BudgetImpegnato8").Value + .Fields("BudgetImpegnato9").Value + .Fields("BudgetImpegnato10").Value


                        .Fields("dataPerido2").Value = .Fields("dataPerido11").Value
                        .Fields("Budget2").Value = .Fields("Budget11").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato11").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato11").Value

                    ' With twelve periods, period 1 sums periods 1 to 11 and period 2 takes period
                    ' 12, the widest grouping the code handles.
                    Case 12
                        .Fields("dataPerido1").Value = .Fields("dataPerido11").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value + .Fields("Budget7").Value + .Fields("Budget8").Value + .Fields("Budget9").Value + .Fields("Budget10").Value + .Fields("Budget11").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value + .Fields("BudgetRealizzato7").Value + .Fields("BudgetRealizzato8").Value + .Fields("BudgetRealizzato9").Value + .Fields("BudgetRealizzato10").Value + .Fields("BudgetRealizzato11").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value + .Fields("BudgetImpegnato7").Value + .Fields("BudgetImpegnato8").Value + .Fields("BudgetImpegnato9").Value + .Fields("BudgetImpegnato10").Value + .Fields("BudgetImpegnato11").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido12").Value
                        .Fields("Budget2").Value = .Fields("Budget12").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato12").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato12").Value


                End Select

                ' The bar advances once per rewritten row, with the same reset rule as in the
                ' first pass.
                If IsLd("gestione_budgettabun") Then

                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    If Passi + posizione_attuale > (Gestione_BudgetReportAndSAL.ProgressBar1.Maximum) Then posizione_attuale = Passi
                    posizione_attuale = Passi + posizione_attuale
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = posizione_attuale
                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    If Passi + posizione_attuale > (Gestione_BudgetReportAndSALExtra.ProgressBar1.Maximum) Then posizione_attuale = Passi
                    posizione_attuale = Passi + posizione_attuale
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = posizione_attuale
                End If

                ' Update saves the regrouped values; a failure here is passed over by the handler
                ' and the loop goes on to the next row.
                rrcd1.Update()
                rrcd1.MoveNext()
            End While
            ' Closing rrcd1 here leaves it free for the copy into the temporary database.
            .Close()
        End With

        ' Apri_SCTemp is called before the copy, which writes through cn_temp.
        ApriDbSede.Apri_SCTemp()


        ' rrcd0 now reads back the regrouped table as the source of the copy, again with a keyset
        ' cursor so its row count is available.
        rrcd0.Open("TabellaUn" & NomePc, cn, adOpenKeyset, adLockPessimistic)
        If IsLd("gestione_budgettabun") Then

        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
        Else

        End If

        ' As before, the count is taken only when there is at least one row, so the division below
        ' never sees zero.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()

            posizione_attuale = 0

            If IsLd("gestione_budgettabun") Then

            ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                Passi = Gestione_BudgetReportAndSAL.ProgressBar1.Maximum / rrcd0.RecordCount
            ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                Passi = Gestione_BudgetReportAndSALExtra.ProgressBar1.Maximum / rrcd0.RecordCount
            Else
                Passi = 10000 / rrcd0.RecordCount
            End If

            rrcd0.MoveFirst()
        End If

        'loggo elenco di tutti i progetti

        With rrcd1
            ' The target is the tabellaun table on cn_temp, not the NomePc-named table on cn, so
            ' the regrouped rows are written through the other connection.
            .Open("tabellaun", cn_temp, adOpenKeyset, adLockPessimistic)

            ' Every row of the regrouped table is appended. Rows already in the target are not
            ' removed here.
            Do While Not rrcd0.EOF

                .AddNew()

                ' Unlike the first pass, this copy carries the contribution columns and all twelve
                ' budget, realised and committed columns. It does not carry the period dates or
                ' the contact and supplier columns.
                .Fields!idprogetto.Value = rrcd0.Fields!idprogetto.Value
                .Fields("DataInizio").Value = rrcd0.Fields!DataInizio.Value
                .Fields("DataFine").Value = rrcd0.Fields!DataFine.Value

                .Fields("idconto").Value = rrcd0.Fields!idconto.Value
                .Fields("IdValuta").Value = rrcd0.Fields!IdValuta.Value
                .Fields("BudgetItem").Value = rrcd0.Fields!BudgetItem.Value
                .Fields("category").Value = rrcd0.Fields!category.Value
                .Fields("IdTipoConto").Value = rrcd0.Fields!IdTipoConto.Value
                .Fields("ContoReport").Value = rrcd0.Fields!ContoReport.Value
                .Fields("nomeconto").Value = rrcd0.Fields!nomeconto.Value

                ' PContribution and O_Contribution are read from the source table even though the
                ' first pass does not set them, so they carry whatever the table holds.
                .Fields("PContribution").Value = rrcd0.Fields!PContribution.Value
                .Fields("O_Contribution").Value = rrcd0.Fields!O_Contribution.Value

                .Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
                .Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
                .Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value

                .Fields("FirstBudgetApproved").Value = rrcd0.Fields("FirstBudgetApproved").Value

                .Fields("Revision").Value = rrcd0.Fields("Revision").Value
                .Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value

                ' All twelve budget columns are copied whatever N_Interim was. After the
                ' regrouping, columns 1 and 2 hold the grouped values and the higher columns hold
                ' the original periods.
                .Fields("Budget1").Value = rrcd0.Fields("Budget1").Value
                .Fields("Budget2").Value = rrcd0.Fields("Budget2").Value
                .Fields("Budget3").Value = rrcd0.Fields("Budget3").Value
                .Fields("Budget4").Value = rrcd0.Fields("Budget4").Value
                .Fields("Budget5").Value = rrcd0.Fields("Budget5").Value
                .Fields("Budget6").Value = rrcd0.Fields("Budget6").Value
                .Fields("Budget7").Value = rrcd0.Fields("Budget7").Value
                .Fields("Budget8").Value = rrcd0.Fields("Budget8").Value
                .Fields("Budget9").Value = rrcd0.Fields("Budget9").Value
                .Fields("Budget10").Value = rrcd0.Fields("Budget10").Value
                .Fields("Budget11").Value = rrcd0.Fields("Budget11").Value
                .Fields("Budget12").Value = rrcd0.Fields("Budget12").Value

                .Fields("BudgetRealizzato1").Value = rrcd0.Fields("BudgetRealizzato1").Value
                .Fields("BudgetRealizzato2").Value = rrcd0.Fields("BudgetRealizzato2").Value
                .Fields("BudgetRealizzato3").Value = rrcd0.Fields("BudgetRealizzato3").Value
                .Fields("BudgetRealizzato4").Value = rrcd0.Fields("BudgetRealizzato4").Value
                .Fields("BudgetRealizzato5").Value = rrcd0.Fields("BudgetRealizzato5").Value
                .Fields("BudgetRealizzato6").Value = rrcd0.Fields("BudgetRealizzato6").Value
                .Fields("BudgetRealizzato7").Value = rrcd0.Fields("BudgetRealizzato7").Value
                .Fields("BudgetRealizzato8").Value = rrcd0.Fields("BudgetRealizzato8").Value
                .Fields("BudgetRealizzato9").Value = rrcd0.Fields("BudgetRealizzato9").Value
                .Fields("BudgetRealizzato10").Value = rrcd0.Fields("BudgetRealizzato10").Value
                .Fields("BudgetRealizzato11").Value = rrcd0.Fields("BudgetRealizzato11").Value
                .Fields("BudgetRealizzato12").Value = rrcd0.Fields("BudgetRealizzato12").Value

                .Fields("BudgetImpegnato1").Value = rrcd0.Fields("BudgetImpegnato1").Value
                .Fields("BudgetImpegnato2").Value = rrcd0.Fields("BudgetImpegnato2").Value
                .Fields("BudgetImpegnato3").Value = rrcd0.Fields("BudgetImpegnato3").Value
                .Fields("BudgetImpegnato4").Value = rrcd0.Fields("BudgetImpegnato4").Value
                .Fields("BudgetImpegnato5").Value = rrcd0.Fields("BudgetImpegnato5").Value
                .Fields("BudgetImpegnato6").Value = rrcd0.Fields("BudgetImpegnato6").Value
                .Fields("BudgetImpegnato7").Value = rrcd0.Fields("BudgetImpegnato7").Value
                .Fields("BudgetImpegnato8").Value = rrcd0.Fields("BudgetImpegnato8").Value
                .Fields("BudgetImpegnato9").Value = rrcd0.Fields("BudgetImpegnato9").Value
                .Fields("BudgetImpegnato10").Value = rrcd0.Fields("BudgetImpegnato10").Value
                .Fields("BudgetImpegnato11").Value = rrcd0.Fields("BudgetImpegnato11").Value
                .Fields("BudgetImpegnato12").Value = rrcd0.Fields("BudgetImpegnato12").Value


                ' Each copied row is committed on its own, so a failure affects only that row.
                .Update()

                ' The bar follows the copy with the same step and reset rule.
                If IsLd("gestione_budgettabun") Then
                ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
                    If Passi + posizione_attuale > (Gestione_BudgetReportAndSAL.ProgressBar1.Maximum) Then posizione_attuale = Passi
                    posizione_attuale = Passi + posizione_attuale
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = posizione_attuale

                ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
                    If Passi + posizione_attuale > (Gestione_BudgetReportAndSALExtra.ProgressBar1.Maximum) Then posizione_attuale = Passi
                    posizione_attuale = Passi + posizione_attuale
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = posizione_attuale
                End If

                ' Advancing the source recordset ends the loop after the last regrouped row.
                rrcd0.MoveNext()
            Loop
            .Close()

        End With
        ' Close_rrcd runs last, with rrcd0 still open from the copy.
        Close_rrcd()


        ' Exit Sub keeps normal flow from falling into the L0 handler.
        Exit Sub
' Resume Next also clears the error state, so the next failure jumps here again instead of ending
' the routine.
L0:
        Resume Next
    End Sub
End Module
