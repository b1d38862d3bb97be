' Copies every row of the query PreparaStampaBudgetmae into TabellaMae, then reworks each
' TabellaMae row period by period so that committed amounts fit within what is left of each
' period's budget. In the first pass each source row becomes one new TabellaMae row holding the
' fixed columns and periods 1 to N_Interim. The second pass walks the whole table and caps
' BudgetImpegnatoK at BudgetK minus BudgetRealizzatoK, or zero when nothing is left. It takes that
' capped amount off BudgetRealizzato of the next period, and finally folds all periods before the
' last into slot 1 and moves the last period into slot 2. The recordsets rrcd0 and rrcd1, the sql
' text and the progress counters posizione_attuale and Passi are shared with the handler at L2,
' which can rebuild the query and restart at L0. When ReportProgetti is loaded, its ProgressBar1
' is shown, advanced once per copied row and once per period handled, and hidden at the end.
Imports ADODB

Partial Module QueryMae
    ''' <summary>
    ''' N_Interim is the number of periods, 1 to 12, that are copied and then processed. It is only
    ''' read here, never assigned, despite being passed ByRef. The sub returns nothing: its whole
    ''' result is the rows written to TabellaMae.
    ''' </summary>
    Public Sub InserisciInTabellaMae(ByRef N_Interim As Integer)

        ' The next line replaces this setting at once, so errors raised before the copy loop
        ' starts go to L2.
        On Error Resume Next

        On Error GoTo L2
        ' The form is checked with IsLd before each use of its bar, so the sub also runs when
        ' ReportProgetti is not loaded.
        If IsLd("ReportProgetti") Then ReportProgetti.ProgressBar1.Visible = True
        ' The handler at L2 rebuilds this same text before retrying, so the two copies of the
        ' query must stay identical.
        sql = " SELECT "
        sql = sql & vbCrLf & " * FROM PreparaStampaBudgetmae "

' Retry point for the handler: only the opening of the source and the steps after it run again,
' not the bar setup above.
L0:
        ' A keyset cursor gives a usable RecordCount and allows MoveLast and MoveFirst.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd0
            ' The guard keeps RecordCount above zero for the divisions below. With an empty
            ' source, posizione_attuale and Passi keep whatever values they already hold, and the
            ' copy loop does not run.
            If Not .EOF Then
                ' Moving to the last row first makes RecordCount cover the whole set before the
                ' step size is computed.
                .MoveLast()
                posizione_attuale = 0
                If IsLd("ReportProgetti") Then
                    ' Each copied row takes one step, so the bar fills over the pass. Example:
                    ' Maximum 100 and 4 rows give Passi 25, and the bar reads 25, 50, 75, 100.
                    Passi = ReportProgetti.ProgressBar1.Maximum / .RecordCount
                Else
                    ' Without the form, a base of 10000 is used. This sub shows the counters only
                    ' through ReportProgetti.
                    Passi = 10000 / .RecordCount
                End If
                ' Rewind so that the copy loop starts from the first source row.
                .MoveFirst()

            End If
        End With
        
        ' The destination is opened on all its columns, with pessimistic locking, so that AddNew
        ' and Update can write to it.
        sql = "select * from  TabellaMae"
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Each source row gives exactly one AddNew and one Update on rrcd1.
            Do While Not rrcd0.EOF
                .AddNew()
                ' From here to the end of the sub, a failing statement is skipped instead of
                ' reaching L2. This includes the whole second pass. A field that cannot be copied
                ' stays as the new row has it, and the row is still saved. If the source is empty,
                ' this line never runs and L2 stays active.
                On Error Resume Next
                ' The fixed columns carry the same names in both recordsets and are copied one to
                ' one.
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("DataInizio").Value = rrcd0.Fields("DataInizio").Value
                .Fields("DataFine").Value = rrcd0.Fields("DataFine").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("BudgetItem").Value = rrcd0.Fields("BudgetItem").Value

                .Fields("category").Value = rrcd0.Fields("category").Value

                .Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
                .Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
                .Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
                .Fields("PContribution").Value = rrcd0.Fields("PContribution").Value
                .Fields("O_Contribution").Value = rrcd0.Fields("O_Contribution").Value
                .Fields("FirstBudgetApproved").Value = rrcd0.Fields("FirstBudgetApproved").Value
                .Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
                .Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
                .Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value
                .Fields("Revision").Value = rrcd0.Fields("Revision").Value
                .Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value
                ' Periods are copied by number. N_Interim 3 copies periods 1, 2 and 3. Values
                ' above 12 stop at period 12 because no Case matches, and values of 0 or less copy
                ' no period. Period columns above N_Interim are left as the new row has them.
                For i = 1 To N_Interim
                    Select Case i
                        Case 1
                            ' Each Case copies the four columns of one period: dataPerido, Budget,
                            ' BudgetRealizzato and BudgetImpegnato, spelled as the tables have
                            ' them.
                            .Fields("dataPerido1").Value = rrcd0.Fields("dataPerido1").Value
                            .Fields("Budget1").Value = rrcd0.Fields("Budget1").Value
                            .Fields("BudgetRealizzato1").Value = rrcd0.Fields("BudgetRealizzato1").Value
                            .Fields("BudgetImpegnato1").Value = rrcd0.Fields("BudgetImpegnato1").Value

                        Case 2
                            .Fields("dataPerido2").Value = rrcd0.Fields("dataPerido2").Value
                            .Fields("Budget2").Value = rrcd0.Fields("Budget2").Value
                            .Fields("BudgetRealizzato2").Value = rrcd0.Fields("BudgetRealizzato2").Value
                            .Fields("BudgetImpegnato2").Value = rrcd0.Fields("BudgetImpegnato2").Value

                        Case 3
                            .Fields("dataPerido3").Value = rrcd0.Fields("dataPerido3").Value
                            .Fields("Budget3").Value = rrcd0.Fields("Budget3").Value
                            .Fields("BudgetRealizzato3").Value = rrcd0.Fields("BudgetRealizzato3").Value
                            .Fields("BudgetImpegnato3").Value = rrcd0.Fields("BudgetImpegnato3").Value

                        Case 4
                            .Fields("dataPerido4").Value = rrcd0.Fields("dataPerido4").Value
                            .Fields("Budget4").Value = rrcd0.Fields("Budget4").Value
                            .Fields("BudgetRealizzato4").Value = rrcd0.Fields("BudgetRealizzato4").Value
                            .Fields("BudgetImpegnato4").Value = rrcd0.Fields("BudgetImpegnato4").Value
                        Case 5
                            .Fields("dataPerido5").Value = rrcd0.Fields("dataPerido5").Value
                            .Fields("Budget5").Value = rrcd0.Fields("Budget5").Value
                            .Fields("BudgetRealizzato5").Value = rrcd0.Fields("BudgetRealizzato5").Value
                            .Fields("BudgetImpegnato5").Value = rrcd0.Fields("BudgetImpegnato5").Value
                        Case 6
                            .Fields("dataPerido6").Value = rrcd0.Fields("dataPerido6").Value
                            .Fields("Budget6").Value = rrcd0.Fields("Budget6").Value
                            .Fields("BudgetRealizzato6").Value = rrcd0.Fields("BudgetRealizzato6").Value
                            .Fields("BudgetImpegnato6").Value = rrcd0.Fields("BudgetImpegnato6").Value
                        Case 7
                            .Fields("dataPerido7").Value = rrcd0.Fields("dataPerido7").Value
                            .Fields("Budget7").Value = rrcd0.Fields("Budget7").Value
                            .Fields("BudgetRealizzato7").Value = rrcd0.Fields("BudgetRealizzato7").Value
                            .Fields("BudgetImpegnato7").Value = rrcd0.Fields("BudgetImpegnato7").Value
                        Case 8
                            .Fields("dataPerido8").Value = rrcd0.Fields("dataPerido8").Value
                            .Fields("Budget8").Value = rrcd0.Fields("Budget8").Value
                            .Fields("BudgetRealizzato8").Value = rrcd0.Fields("BudgetRealizzato8").Value
                            .Fields("BudgetImpegnato8").Value = rrcd0.Fields("BudgetImpegnato8").Value
                        Case 9
                            .Fields("dataPerido9").Value = rrcd0.Fields("dataPerido9").Value
                            .Fields("Budget9").Value = rrcd0.Fields("Budget9").Value
                            .Fields("BudgetRealizzato9").Value = rrcd0.Fields("BudgetRealizzato9").Value
                            .Fields("BudgetImpegnato9").Value = rrcd0.Fields("BudgetImpegnato9").Value
                        Case 10
                            .Fields("dataPerido10").Value = rrcd0.Fields("dataPerido10").Value
                            .Fields("Budget10").Value = rrcd0.Fields("Budget10").Value
                            .Fields("BudgetRealizzato10").Value = rrcd0.Fields("BudgetRealizzato10").Value
                            .Fields("BudgetImpegnato10").Value = rrcd0.Fields("BudgetImpegnato10").Value
                        Case 11
                            .Fields("dataPerido11").Value = rrcd0.Fields("dataPerido11").Value
                            .Fields("Budget11").Value = rrcd0.Fields("Budget11").Value
                            .Fields("BudgetRealizzato11").Value = rrcd0.Fields("BudgetRealizzato11").Value
                            .Fields("BudgetImpegnato11").Value = rrcd0.Fields("BudgetImpegnato11").Value
                        Case 12
                            .Fields("dataPerido12").Value = rrcd0.Fields("dataPerido12").Value
                            .Fields("Budget12").Value = rrcd0.Fields("Budget12").Value
                            .Fields("BudgetRealizzato12").Value = rrcd0.Fields("BudgetRealizzato12").Value
                            .Fields("BudgetImpegnato12").Value = rrcd0.Fields("BudgetImpegnato12").Value

                    End Select

                Next
                ' Writes the new row to TabellaMae before the next source row is read.
                .Update()
                If IsLd("ReportProgetti") Then
                    ' Wrap rule: with Maximum 100 and Passi 30, the bar reads 30, 60, 90. The next
                    ' step would give 120 > 100, so the position is set to 30 and then raised to
                    ' 60. This keeps Value within Maximum.
                    If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                        posizione_attuale = Passi
                    End If
                    posizione_attuale = posizione_attuale + Passi
                    ReportProgetti.ProgressBar1.Value = posizione_attuale
                End If


                ' Advances the source. The loop ends when rrcd0 reaches EOF.
                rrcd0.MoveNext()
            Loop

        End With
        ' Both recordsets are closed so that rrcd1 can be reopened on the full table, including
        ' the rows just added. rrcd0 being closed is also what makes L2 rebuild sql before a
        ' retry.
        rrcd0.Close()
        rrcd1.Close()
        With rrcd1
            ' The table name alone is the source, so every row of Tabellamae is processed, not
            ' only those added above.
            .Open("Tabellamae", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsLd("ReportProgetti") Then
                ReportProgetti.ProgressBar1.Visible = True
            Else

            End If
            ' Same guard as the first pass: it keeps RecordCount above zero and rewinds after
            ' counting.
            If Not .EOF Then
                .MoveLast()
                posizione_attuale = 0
                If IsLd("ReportProgetti") Then
                    ' Each row takes exactly N_Interim steps: one per period handled, with period
                    ' 12's step taken at L1. Dividing by rows × N_Interim therefore fills the bar
                    ' once. Example: Maximum 120, 3 rows and N_Interim 4 give Passi 10, and 12
                    ' steps reach 120.
                    Passi = ReportProgetti.ProgressBar1.Maximum / (.RecordCount * N_Interim)
                Else
                    ' This fallback is not scaled by N_Interim.
                    Passi = 10000 / .RecordCount
                End If
                .MoveFirst()
            End If
            ' Rows are independent. Within a row the periods go in order, because each one changes
            ' the next period's realised amount before that period is checked.
            Do While Not .EOF
                ' Period 1 rule: when the realised amount is below budget, the commitment becomes
                ' the smaller of itself and the remainder. Example: Budget1 100, BudgetRealizzato1
                ' 70 and BudgetImpegnato1 50 give a remainder of 30, so BudgetImpegnato1 becomes
                ' 30.
                Select Case .Fields("BudgetRealizzato1").Value
                    Case Is < .Fields("Budget1").Value
                        If .Fields("Budget1").Value - .Fields("BudgetRealizzato1").Value > .Fields("BudgetImpegnato1").Value Then
                            ' This self-assignment leaves the value unchanged: a commitment
                            ' smaller than the remainder is kept. When the two are equal, the Else
                            ' branch writes the same number.
                            .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value
                        Else
                            .Fields("BudgetImpegnato1").Value = .Fields("Budget1").Value - .Fields("BudgetRealizzato1").Value
                        End If
                    Case Else
                        ' A realised amount at or above budget leaves no room. Example: Budget1
                        ' 100 and BudgetRealizzato1 120 set BudgetImpegnato1 to 0.
                        .Fields("BudgetImpegnato1").Value = 0
                End Select
                ' The capped commitment is taken off the next period's realised amount. Continuing
                ' the example, BudgetRealizzato2 40 becomes 40 − 30 = 10. This runs whatever
                ' N_Interim is, and it must come before period 2 is checked, because that check
                ' reads the reduced value.
                .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato2").Value - .Fields("BudgetImpegnato1").Value

                ' Each period's changes are saved on the same row before the next period is
                ' handled.
                .Update()
                ' One progress step per period handled.
                If IsLd("ReportProgetti") Then
                    If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                        posizione_attuale = Passi
                    End If
                    posizione_attuale = posizione_attuale + Passi
                    ReportProgetti.ProgressBar1.Value = posizione_attuale
                Else

                End If

                ' With N_Interim below 2, only period 1 is handled, and control falls through to
                ' L1, where no Case matches 1.
                If N_Interim < 2 Then

                Else
                    ' Period 2 follows the same rule, using BudgetRealizzato2 as already reduced
                    ' by period 1. Example: Budget2 50, BudgetRealizzato2 10 and BudgetImpegnato2
                    ' 60 give a remainder of 40. BudgetImpegnato2 becomes 40, and
                    ' BudgetRealizzato3 is lowered by 40.
                    Select Case .Fields("BudgetRealizzato2").Value
                        Case Is < .Fields("Budget2").Value
                            If .Fields("Budget2").Value - .Fields("BudgetRealizzato2").Value > .Fields("BudgetImpegnato2").Value Then
                                .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato2").Value
                            Else
                                .Fields("BudgetImpegnato2").Value = .Fields("Budget2").Value - .Fields("BudgetRealizzato2").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato2").Value = 0
                    End Select
                    .Fields("BudgetRealizzato3").Value = .Fields("BudgetRealizzato3").Value - .Fields("BudgetImpegnato2").Value

                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    ' From here on, period K is handled only when N_Interim is at least K.
                    ' Otherwise GoTo L1 skips the remaining periods but still reaches the fold and
                    ' the final Update.
                    If N_Interim < 3 Then GoTo L1

                    ' Period 3 rule: cap BudgetImpegnato3 to Budget3 − BudgetRealizzato3, or 0
                    ' when nothing is left, then lower BudgetRealizzato4 by the result.
                    Select Case .Fields("BudgetRealizzato3").Value
                        Case Is < .Fields("Budget3").Value
                            If .Fields("Budget3").Value - .Fields("BudgetRealizzato3").Value > .Fields("BudgetImpegnato3").Value Then
                                .Fields("BudgetImpegnato3").Value = .Fields("BudgetImpegnato3").Value
                            Else
                                .Fields("BudgetImpegnato3").Value = .Fields("Budget3").Value - .Fields("BudgetRealizzato3").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato3").Value = 0
                    End Select
                    .Fields("BudgetRealizzato4").Value = .Fields("BudgetRealizzato4").Value - .Fields("BudgetImpegnato3").Value


                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    ' Periods 4 to 11 repeat the same three steps: cap, carry into the next
                    ' period, then save and step the bar.
                    If N_Interim < 4 Then GoTo L1

                    ' Period 4 uses BudgetRealizzato4 as lowered by period 3.
                    Select Case .Fields("BudgetRealizzato4").Value
                        Case Is < .Fields("Budget4").Value
                            If .Fields("Budget4").Value - .Fields("BudgetRealizzato4").Value > .Fields("BudgetImpegnato4").Value Then
                                .Fields("BudgetImpegnato4").Value = .Fields("BudgetImpegnato4").Value
                            Else
                                .Fields("BudgetImpegnato4").Value = .Fields("Budget4").Value - .Fields("BudgetRealizzato4").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato4").Value = 0
                    End Select
                    .Fields("BudgetRealizzato5").Value = .Fields("BudgetRealizzato5").Value - .Fields("BudgetImpegnato4").Value


                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    If N_Interim < 5 Then GoTo L1

                    ' Period 5 uses BudgetRealizzato5 as lowered by period 4.
                    Select Case .Fields("BudgetRealizzato5").Value
                        Case Is < .Fields("Budget5").Value
                            If .Fields("Budget5").Value - .Fields("BudgetRealizzato5").Value > .Fields("BudgetImpegnato5").Value Then
                                .Fields("BudgetImpegnato5").Value = .Fields("BudgetImpegnato5").Value
                            Else
                                .Fields("BudgetImpegnato5").Value = .Fields("Budget5").Value - .Fields("BudgetRealizzato5").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato5").Value = 0
                    End Select
                    .Fields("BudgetRealizzato6").Value = .Fields("BudgetRealizzato6").Value - .Fields("BudgetImpegnato5").Value


                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    If N_Interim < 6 Then GoTo L1

                    ' Period 6 uses BudgetRealizzato6 as lowered by period 5.
                    Select Case .Fields("BudgetRealizzato6").Value
                        Case Is < .Fields("Budget6").Value
                            If .Fields("Budget6").Value - .Fields("BudgetRealizzato6").Value > .Fields("BudgetImpegnato6").Value Then
                                .Fields("BudgetImpegnato6").Value = .Fields("BudgetImpegnato6").Value
                            Else
                                .Fields("BudgetImpegnato6").Value = .Fields("Budget6").Value - .Fields("BudgetRealizzato6").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato6").Value = 0
                    End Select
                    .Fields("BudgetRealizzato7").Value = .Fields("BudgetRealizzato7").Value - .Fields("BudgetImpegnato6").Value

                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    If N_Interim < 7 Then GoTo L1

                    ' Period 7 uses BudgetRealizzato7 as lowered by period 6.
                    Select Case .Fields("BudgetRealizzato7").Value
                        Case Is < .Fields("Budget7").Value
                            If .Fields("Budget7").Value - .Fields("BudgetRealizzato7").Value > .Fields("BudgetImpegnato7").Value Then
                                .Fields("BudgetImpegnato7").Value = .Fields("BudgetImpegnato7").Value
                            Else
                                .Fields("BudgetImpegnato7").Value = .Fields("Budget7").Value - .Fields("BudgetRealizzato7").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato7").Value = 0
                    End Select
                    .Fields("BudgetRealizzato8").Value = .Fields("BudgetRealizzato8").Value - .Fields("BudgetImpegnato7").Value

                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    If N_Interim < 8 Then GoTo L1

                    ' Period 8 uses BudgetRealizzato8 as lowered by period 7.
                    Select Case .Fields("BudgetRealizzato8").Value
                        Case Is < .Fields("Budget8").Value
                            If .Fields("Budget8").Value - .Fields("BudgetRealizzato8").Value > .Fields("BudgetImpegnato8").Value Then
                                .Fields("BudgetImpegnato8").Value = .Fields("BudgetImpegnato8").Value
                            Else
                                .Fields("BudgetImpegnato8").Value = .Fields("Budget8").Value - .Fields("BudgetRealizzato8").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato8").Value = 0
                    End Select
                    .Fields("BudgetRealizzato9").Value = .Fields("BudgetRealizzato9").Value - .Fields("BudgetImpegnato8").Value

                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    If N_Interim < 9 Then GoTo L1

                    ' Period 9 uses BudgetRealizzato9 as lowered by period 8.
                    Select Case .Fields("BudgetRealizzato9").Value
                        Case Is < .Fields("Budget9").Value
                            If .Fields("Budget9").Value - .Fields("BudgetRealizzato9").Value > .Fields("BudgetImpegnato9").Value Then
                                .Fields("BudgetImpegnato9").Value = .Fields("BudgetImpegnato9").Value
                            Else
                                .Fields("BudgetImpegnato9").Value = .Fields("Budget9").Value - .Fields("BudgetRealizzato9").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato9").Value = 0
                    End Select
                    .Fields("BudgetRealizzato10").Value = .Fields("BudgetRealizzato10").Value - .Fields("BudgetImpegnato9").Value

                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If

                    If N_Interim < 10 Then GoTo L1

                    ' Period 10 uses BudgetRealizzato10 as lowered by period 9.
                    Select Case .Fields("BudgetRealizzato10").Value
                        Case Is < .Fields("Budget10").Value
                            If .Fields("Budget10").Value - .Fields("BudgetRealizzato10").Value > .Fields("BudgetImpegnato10").Value Then
                                .Fields("BudgetImpegnato10").Value = .Fields("BudgetImpegnato10").Value
                            Else
                                .Fields("BudgetImpegnato10").Value = .Fields("Budget10").Value - .Fields("BudgetRealizzato10").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato10").Value = 0
                    End Select
                    .Fields("BudgetRealizzato11").Value = .Fields("BudgetRealizzato11").Value - .Fields("BudgetImpegnato10").Value

                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    If N_Interim < 11 Then GoTo L1

                    ' Period 11 uses BudgetRealizzato11 as lowered by period 10, and lowers
                    ' BudgetRealizzato12 in turn.
                    Select Case .Fields("BudgetRealizzato11").Value
                        Case Is < .Fields("Budget11").Value
                            If .Fields("Budget11").Value - .Fields("BudgetRealizzato11").Value > .Fields("BudgetImpegnato11").Value Then
                                .Fields("BudgetImpegnato11").Value = .Fields("BudgetImpegnato11").Value
                            Else
                                .Fields("BudgetImpegnato11").Value = .Fields("Budget11").Value - .Fields("BudgetRealizzato11").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato11").Value = 0
                    End Select
                    .Fields("BudgetRealizzato12").Value = .Fields("BudgetRealizzato12").Value - .Fields("BudgetImpegnato11").Value


                    .Update()
                    If IsLd("ReportProgetti") Then
                        If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                            posizione_attuale = Passi
                        End If
                        posizione_attuale = posizione_attuale + Passi
                        ReportProgetti.ProgressBar1.Value = posizione_attuale
                    Else

                    End If
                    ' Only N_Interim 12 or more reaches period 12.
                    If N_Interim < 12 Then GoTo L1

                    ' Period 12 is capped like the others, but there is no later period to carry
                    ' into. Its save and bar step come after L1.
                    Select Case .Fields("BudgetRealizzato12").Value
                        Case Is < .Fields("Budget12").Value
                            If .Fields("Budget12").Value - .Fields("BudgetRealizzato12").Value > .Fields("BudgetImpegnato12").Value Then
                                .Fields("BudgetImpegnato12").Value = .Fields("BudgetImpegnato12").Value
                            Else
                                .Fields("BudgetImpegnato12").Value = .Fields("Budget12").Value - .Fields("BudgetRealizzato12").Value
                            End If

                        Case Else
                            .Fields("BudgetImpegnato12").Value = 0
                    End Select

                End If
' Fold step: the periods before the last are summed into slot 1, and the last period moves into
' slot 2. Columns of slots 3 and above keep their values.
L1:
                Select Case N_Interim
                    ' With two periods nothing needs folding, so these self-assignments leave the
                    ' row as it is.
                    Case 2

                        .Fields("dataPerido1").Value = .Fields("dataPerido1").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido2").Value
                        .Fields("Budget2").Value = .Fields("Budget2").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato2").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato2").Value

                    ' Every read of period 2 comes before period 2 is overwritten, so reversing
                    ' the steps would sum or date with period 3's values. Example: Budget1 100,
                    ' Budget2 50 and Budget3 80 give Budget1 150 and Budget2 80, with dataPerido1
                    ' taking period 2's date.
                    Case 3

                        .Fields("dataPerido1").Value = .Fields("dataPerido2").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido3").Value
                        .Fields("Budget2").Value = .Fields("Budget3").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato3").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato3").Value

                    ' General rule for N_Interim n from 3 to 12: slot 1 gets the sums of periods 1
                    ' to n−1 and the date of period n−1, and slot 2 gets period n.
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

                    ' Eight periods: slot 1 sums periods 1 to 7, dated with dataPerido7, and slot
                    ' 2 takes period 8.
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

                    ' Ten periods: slot 1 sums periods 1 to 9, dated with dataPerido9, and slot 2
                    ' takes period 10.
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

                    ' Twelve periods: slot 1 sums periods 1 to 11, dated with dataPerido11, and
                    ' slot 2 takes period 12.
                    Case 12

                        .Fields("dataPerido1").Value = .Fields("dataPerido11").Value
                        .Fields("Budget1").Value = .Fields("Budget1").Value + .Fields("Budget2").Value + .Fields("Budget3").Value + .Fields("Budget4").Value + .Fields("Budget5").Value + .Fields("Budget6").Value + .Fields("Budget7").Value + .Fields("Budget8").Value + .Fields("Budget9").Value + .Fields("Budget10").Value + .Fields("Budget11").Value
                        .Fields("BudgetRealizzato1").Value = .Fields("BudgetRealizzato1").Value + .Fields("BudgetRealizzato2").Value + .Fields("BudgetRealizzato3").Value + .Fields("BudgetRealizzato4").Value + .Fields("BudgetRealizzato5").Value + .Fields("BudgetRealizzato6").Value + .Fields("BudgetRealizzato7").Value + .Fields("BudgetRealizzato8").Value + .Fields("BudgetRealizzato9").Value + .Fields("BudgetRealizzato10").Value + .Fields("BudgetRealizzato11").Value
                        .Fields("BudgetImpegnato1").Value = .Fields("BudgetImpegnato1").Value + .Fields("BudgetImpegnato2").Value + .Fields("BudgetImpegnato3").Value + .Fields("BudgetImpegnato4").Value + .Fields("BudgetImpegnato5").Value + .Fields("BudgetImpegnato6").Value + .Fields("BudgetImpegnato7").Value + .Fields("BudgetImpegnato8").Value + .Fields("BudgetImpegnato9").Value + .Fields("BudgetImpegnato10").Value + .Fields("BudgetImpegnato11").Value

                        .Fields("dataPerido2").Value = .Fields("dataPerido12").Value
                        .Fields("Budget2").Value = .Fields("Budget12").Value
                        .Fields("BudgetRealizzato2").Value = .Fields("BudgetRealizzato12").Value
                        .Fields("BudgetImpegnato2").Value = .Fields("BudgetImpegnato12").Value


                        ' This is the twelfth step for the row, the one period 12 did not take, so
                        ' the bar still fills exactly when N_Interim is 12.
                        If IsLd("ReportProgetti") Then
                            If Passi + posizione_attuale > ReportProgetti.ProgressBar1.Maximum Then
                                posizione_attuale = Passi
                            End If
                            posizione_attuale = posizione_attuale + Passi
                            ReportProgetti.ProgressBar1.Value = posizione_attuale
                        Else

                        End If

                End Select

                ' Saves the capped period 12 and the fold. For N_Interim 1, or outside 2 to 12,
                ' nothing has changed since the last Update.
                .Update()

                ' Next TabellaMae row. The loop ends at EOF.
                .MoveNext()
            Loop
            ' Only rrcd1 is open at this point; rrcd0 was closed after the copy.
            .Close()
        End With
        ' The bar is hidden only on this path through the end of the second pass.
        If IsLd("ReportProgetti") Then ReportProgetti.ProgressBar1.Visible = False
        ' Leaving here keeps control from running into the handler below.
        Exit Sub
L2:
        ' The message shows the error number and description for every error reaching the handler,
        ' before the handler decides between retry and Resume Next.
        MsgBox(Err().Number & "  " & Err().Description & " Riprovo!!!")
        ' For this error number, control restarts at L0 and opens rrcd0 again. When rrcd0 is
        ' closed, sql is first set back to the source query; otherwise it keeps what it holds.
        ' The bar setup above L0 is not repeated.
        ' Any other error continues with the statement after the one that failed.
        If Err().Number = -2147217871 Then
            If rrcd0.State = ObjectStateEnum.adStateClosed Then
                sql = " SELECT "
                sql = sql & vbCrLf & " * FROM PreparaStampaBudgetmae "
            End If
            Resume L0
        End If
        Resume Next

    End Sub
End Module
