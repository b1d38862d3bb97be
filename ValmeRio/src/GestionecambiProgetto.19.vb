' Builds FIFO opening layers of foreign-currency cash for the project in Id_Progetto. For each
' account group with a positive euro balance dated before DataInizio, it walks that account's
' ledger rows newest first and appends to the table named Entrate plus ApriDbSede.NomePc the
' deposits that make up the balance, cutting the last one down to the part still needed. The sub
' relies on state declared outside it: cn, NomeContabilità, the recordsets rrcd0, rrcd1 and rrcd2,
' the sql buffer, the running remainder ResiduoEuro and the progress counters P, PP, P1 and PP1.
' rrcd1 stays open for the whole run, while rrcd2 is reopened and closed once per group. Option5
' chooses DataReport or DataTransazione both for the date cut-off and for the date written out.
' ProgressBar1 advances once per group and ProgressBar2 once per ledger row, on whichever budget
' report form is loaded.
Partial Module GestionecambiProgetto


    Public Sub EntrateAperturaFifo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)
        On Error GoTo Err_

        ' rrcd1 is opened as an updatable keyset on the output table so each chosen ledger row can
        ' be appended with AddNew. It must be closed when this sub starts, or Open raises an error
        ' and the handler runs.
        rrcd1.Open("Entrate" & ApriDbSede.NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset,
              ADODB.LockTypeEnum.adLockPessimistic)

        Dim f As Double

        ' EntrateAperturaFifo
        With rrcd0
            ' The grouping query returns one row per account, Definito value and currency. Each
            ' row holds the net amount in currency (Valuta), in euro (Euro) and their ratio
            ' (Tasso), over project rows dated strictly before DataInizio. A row dated on
            ' DataInizio itself is therefore not part of the opening balance.
            sql = "Select "
            sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
            sql = sql & vbCrLf & " " & NomeContabilità & ".definito,"
            sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
            sql = sql & vbCrLf & " SUM(" & NomeContabilità & ".ImportoDepositi - " & NomeContabilità & ".ImportoPrelievi) AS Valuta,"
            sql = sql & vbCrLf & " SUM(" & NomeContabilità & ".EuroDepositi - " & NomeContabilità & ".EuroPrelievi) AS Euro,"
            sql = sql & vbCrLf & " (SUM(" & NomeContabilità & ".ImportoDepositi - " & NomeContabilità & ".ImportoPrelievi))"
            sql = sql & vbCrLf & "  / (SUM(" & NomeContabilità & ".EuroDepositi - " & NomeContabilità & ".EuroPrelievi)) AS Tasso"

            sql = sql & vbCrLf & " FROM         "
            sql = sql & vbCrLf & " " & NomeContabilità & " "
            sql = sql & vbCrLf & " INNER JOIN conti ON " & NomeContabilità & ".IDConto = conti.IdConto"
            sql = sql & vbCrLf & " WHERE     "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdProgettorendiconto =" & Id_Progetto & ") "

            sql = sql & vbCrLf & " and "

            If Option5 = True Then
                sql = sql & NomeContabilità & ".DataReport"
            Else
                sql = sql & NomeContabilità & ".DataTransazione"
            End If

            sql = sql & vbCrLf & " <  " & StringaData(DataInizio)
            ' Only accounts whose conti.IdGruppi starts with C.IV are grouped.
            sql = sql & vbCrLf & " AND (conti.IdGruppi LIKE N'C.IV%') "
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
            sql = sql & vbCrLf & " " & NomeContabilità & ".definito,"
            sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta "
            ' HAVING keeps currencies with IdValuta above 1001 and only groups whose euro balance
            ' is positive. Every group that reaches the loop therefore has euro left to allocate,
            ' and a group netting to zero or below writes nothing.
            sql = sql & vbCrLf & " Having (" & NomeContabilità & ".IdValuta > 1001)"
            sql = sql & vbCrLf & " and  SUM(" & NomeContabilità & ".EuroDepositi - " & NomeContabilità & ".EuroPrelievi) >0"

            On Error GoTo Err_
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            P = 0
            PP = 0

            ' MoveLast before reading RecordCount makes the keyset cursor report the full count. P
            ' is then each group's share of 100; for example, 4 groups give 25 each. On an empty
            ' result P stays 0 and the loop body never runs.
            If .EOF = False Then
                .MoveLast()
                P = 100 / .RecordCount
                .MoveFirst()
            End If
            Do While .EOF = False
                ' The detail query reads every ledger row of the group's account that is dated
                ' before DataInizio and has a Definito that is neither 0 nor null. Rows come
                ' newest first by datatransazione, so the balance is matched against the most
                ' recent movements first. Apart from the date and Definito, its only filter is
                ' idconto.
                sql = "select * from " & NomeContabilità & ""
                sql = sql & vbCrLf & "  where"
                sql = sql & vbCrLf & " idconto = " & .Fields("idconto").Value
                sql = sql & vbCrLf & " and "

                If Option5 = True Then
                    sql = sql & NomeContabilità & ".DataReport"
                Else
                    sql = sql & NomeContabilità & ".DataTransazione"
                End If
                sql = sql & vbCrLf & "  <  " & StringaData(DataInizio)
                sql = sql & vbCrLf & " AND (NOT (" & NomeContabilità & ".Definito = 0)) "

                sql = sql & vbCrLf & " AND (NOT (" & NomeContabilità & ".Definito is null)) "

                sql = sql & vbCrLf & " order by datatransazione desc"


                rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' ResiduoEuro starts at the group's euro balance and is consumed deposit by
                ' deposit. It is the euro still to be explained by older rows.
                ResiduoEuro = .Fields("Euro").Value
                P1 = 0
                PP1 = 0
                If rrcd2.EOF = False Then
                    rrcd2.MoveLast()
                    P1 = 100 / rrcd2.RecordCount
                    rrcd2.MoveFirst()
                End If

                Do While rrcd2.EOF = False

                    ' Rows with a euro withdrawal hold none of the balance and are skipped. All
                    ' others are measured by eurodepositi, which is taken off ResiduoEuro.
                    If rrcd2.Fields("europrelievi").Value > 0 Then

                        ' Skipped rows are still scanned so the progress bar still advances.
                        If ResiduoEuro <= 0 Or rrcd2.Fields("europrelievi").Value > 0 Then

                            GoTo eco
                        End If

                        If ResiduoEuro > rrcd2.Fields("europrelievi").Value Then
                            ResiduoEuro = ResiduoEuro - rrcd2.Fields("europrelievi").Value
                            rrcd1.AddNew()

                            If Option5 = True Then
                                rrcd1.Fields("data").Value = rrcd2.Fields("DataReport").Value
                            Else
                                rrcd1.Fields("data").Value = rrcd2.Fields("dataTransazione").Value
                            End If

                            rrcd1.Fields("definito").Value = rrcd2.Fields("definito").Value
                            rrcd1.Fields("idorigine").Value = rrcd2.Fields("idorigine").Value
                            rrcd1.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                            rrcd1.Fields("idsede").Value = rrcd2.Fields("idsede").Value
                            rrcd1.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                            rrcd1.Fields("idconto").Value = rrcd2.Fields("idconto").Value
                            rrcd1.Fields("Entrate").Value = rrcd2.Fields("importodepositi").Value
                            rrcd1.Fields("entrateeuro").Value = rrcd2.Fields("eurodepositi").Value
                            rrcd1.Fields("Uscite").Value = rrcd2.Fields("importoprelievi").Value
                            rrcd1.Fields("usciteeuro").Value = rrcd2.Fields("europrelievi").Value
                            If IsNt(rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value) = False Then
                                rrcd1.Fields("Tasso").Value = Math.Round((rrcd2.Fields("importodepositi").Value + rrcd2.Fields("importoprelievi").Value) / (rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value), 6)
                            End If
                            rrcd1.Fields("Residuo").Value = 0
                            rrcd1.Fields("ResiduoEuro").Value = ResiduoEuro
                            rrcd1.Fields("Description").Value = rrcd2.Fields("Description").Value
                            Cn_rrcd1Update(rrcd1)
                        Else
                            f = 1
                            f = ResiduoEuro / rrcd2.Fields("europrelievi").Value
                            rrcd1.AddNew()
                            If Option5 = True Then
                                rrcd1.Fields("data").Value = rrcd2.Fields("DataReport").Value
                            Else
                                rrcd1.Fields("data").Value = rrcd2.Fields("dataTransazione").Value
                            End If

                            rrcd1.Fields("idorigine").Value = rrcd2.Fields("idorigine").Value
                            rrcd1.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                            rrcd1.Fields("idsede").Value = rrcd2.Fields("idsede").Value
                            rrcd1.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                            rrcd1.Fields("idconto").Value = rrcd2.Fields("idconto").Value
                            rrcd1.Fields("Entrate").Value = rrcd2.Fields("importodepositi").Value * f
                            rrcd1.Fields("entrateeuro").Value = 0
                            rrcd1.Fields("definito").Value = rrcd2.Fields("definito").Value
                            rrcd1.Fields("Uscite").Value = rrcd2.Fields("importoprelievi").Value * f
                            rrcd1.Fields("usciteeuro").Value = ResiduoEuro
                            If IsNt(rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value) = False Then
                                rrcd1.Fields("Tasso").Value = Math.Round((rrcd2.Fields("importodepositi").Value + rrcd2.Fields("importoprelievi").Value) / (rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value), 6)
                            End If
                            rrcd1.Fields("Residuo").Value = 0
                            rrcd1.Fields("ResiduoEuro").Value = ResiduoEuro
                            rrcd1.Fields("Description").Value = rrcd2.Fields("Description").Value
                            ResiduoEuro = 0

                            Cn_rrcd1Update(rrcd1)
                        End If

                    Else
                        ' Once the balance is used up, every later and older row of the account
                        ' writes nothing and only advances the progress bar.
                        If ResiduoEuro <= 0 Then
                            GoTo eco
                        End If

                        ' A deposit smaller than what remains is taken whole: it is subtracted and
                        ' copied unchanged, with ResiduoEuro recording what is still left after
                        ' it. Example: a balance of 500 and a 300 euro deposit leave 200, which is
                        ' stored on that row.
                        If ResiduoEuro > rrcd2.Fields("eurodepositi").Value Then
                            ResiduoEuro = ResiduoEuro - rrcd2.Fields("eurodepositi").Value
                            rrcd1.AddNew()

                            If Option5 = True Then
                                rrcd1.Fields("data").Value = rrcd2.Fields("DataReport").Value
                            Else
                                rrcd1.Fields("data").Value = rrcd2.Fields("dataTransazione").Value
                            End If

                            rrcd1.Fields("idorigine").Value = rrcd2.Fields("idorigine").Value
                            rrcd1.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                            rrcd1.Fields("idsede").Value = rrcd2.Fields("idsede").Value
                            rrcd1.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                            rrcd1.Fields("idconto").Value = rrcd2.Fields("idconto").Value
                            rrcd1.Fields("definito").Value = rrcd2.Fields("definito").Value
                            rrcd1.Fields("Entrate").Value = rrcd2.Fields("importodepositi").Value
                            rrcd1.Fields("entrateeuro").Value = rrcd2.Fields("eurodepositi").Value
                            rrcd1.Fields("Uscite").Value = rrcd2.Fields("importoprelievi").Value
                            rrcd1.Fields("usciteeuro").Value = rrcd2.Fields("europrelievi").Value
                            ' Tasso is the row's currency-to-euro ratio rounded to 6 places. It is
                            ' set only when IsNt on the euro sum returns False; otherwise Tasso is
                            ' not assigned.
                            If IsNt(rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value) = False Then
                                rrcd1.Fields("Tasso").Value = Math.Round((rrcd2.Fields("importodepositi").Value + rrcd2.Fields("importoprelievi").Value) / (rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value), 6)
                            End If
                            rrcd1.Fields("Residuo").Value = 0
                            rrcd1.Fields("ResiduoEuro").Value = ResiduoEuro
                            rrcd1.Fields("Description").Value = rrcd2.Fields("Description").Value
                            Cn_rrcd1Update(rrcd1)
                        Else
                            ' The deposit that covers the rest, including an exact match where f
                            ' is 1, is prorated: f is the fraction of its euro still needed and
                            ' scales both currency amounts. Continuing the example, 200 left
                            ' against a 400 euro deposit gives f = 0.5, so half of importodepositi
                            ' is written with entrateeuro 200. eurodepositi cannot be zero here,
                            ' because this branch needs eurodepositi at least ResiduoEuro, which
                            ' is above 0.
                            f = 1
                            f = ResiduoEuro / rrcd2.Fields("eurodepositi").Value
                            rrcd1.AddNew()
                            If Option5 = True Then
                                rrcd1.Fields("data").Value = rrcd2.Fields("DataReport").Value
                            Else
                                rrcd1.Fields("data").Value = rrcd2.Fields("dataTransazione").Value
                            End If

                            rrcd1.Fields("idorigine").Value = rrcd2.Fields("idorigine").Value
                            rrcd1.Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                            rrcd1.Fields("idsede").Value = rrcd2.Fields("idsede").Value
                            rrcd1.Fields("IdValuta").Value = rrcd2.Fields("IdValuta").Value
                            rrcd1.Fields("idconto").Value = rrcd2.Fields("idconto").Value
                            rrcd1.Fields("definito").Value = rrcd2.Fields("definito").Value
                            rrcd1.Fields("Entrate").Value = rrcd2.Fields("importodepositi").Value * f
                            rrcd1.Fields("entrateeuro").Value = ResiduoEuro
                            rrcd1.Fields("Uscite").Value = rrcd2.Fields("importoprelievi").Value * f
                            rrcd1.Fields("usciteeuro").Value = 0
                            If IsNt(rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value) = False Then
                                rrcd1.Fields("Tasso").Value = Math.Round((rrcd2.Fields("importodepositi").Value + rrcd2.Fields("importoprelievi").Value) / (rrcd2.Fields("eurodepositi").Value + rrcd2.Fields("europrelievi").Value), 6)
                            End If
                            rrcd1.Fields("Residuo").Value = 0
                            ' On this row ResiduoEuro holds the portion taken from the deposit,
                            ' not what is left. It is zeroed right after, so every remaining row
                            ' of the account jumps to eco.
                            rrcd1.Fields("ResiduoEuro").Value = ResiduoEuro
                            rrcd1.Fields("Description").Value = rrcd2.Fields("Description").Value
                            ResiduoEuro = 0
                            Cn_rrcd1Update(rrcd1)
                        End If
                    End If
' eco is reached by every row, whether written or skipped. PP1 restarts at 0 for each group. If
' the next step would pass 100, PP1 restarts at one step, so the value given to ProgressBar2 never
' goes above 100.
eco:
                    'riprende
                    If PP1 + P1 > 100 Then PP1 = P1
                    PP1 = PP1 + P1

                    ' Progress bars are updated only when IsLd reports Gestione_BudgetTabUn as not
                    ' loaded. Select Case True then updates only the first of the two report forms
                    ' that IsLd reports as loaded.
                    If IsLd("Gestione_BudgetTabUn") = True Then

                    Else
                        Select Case True

                            Case IsLd("Gestione_BudgetReportAndSAL") = True
                                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1

                            Case IsLd("Gestione_BudgetReportAndSALExtra") = True
                                Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
                        End Select

                    End If
                    rrcd2.MoveNext()
                Loop
                ' rrcd2 must be closed before the next group, because the same object is reopened
                ' with a new query.
                rrcd2.Close()
                ' PP advances by one group's share, using the same restart rule as PP1.
                If PP + P > 100 Then PP = P
                PP = PP + P

                If IsLd("Gestione_BudgetTabUn") = True Then

                Else
                    Select Case True

                        Case IsLd("Gestione_BudgetReportAndSAL") = True
                            Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP

                        Case IsLd("Gestione_BudgetReportAndSALExtra") = True
                            Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
                    End Select
                End If

                .MoveNext()
            Loop
            .Close()

        End With

        ' rrcd1 is closed only after all groups, so every appended row goes through the same open
        ' recordset.
        rrcd1.Close()

        Exit Sub
' Every error shows its message, closes the recordsets that are still open and leaves the sub.
Err_:
        MsgBox(Err.Description)

        If rrcd2.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd2.Close()
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            ' A pending AddNew from the failing row is cancelled first, since ADO will not Close a
            ' recordset with an edit in progress. The partly filled record is therefore not saved.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If

    End Sub

End Module
