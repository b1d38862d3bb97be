' Rebalances double-entry transactions in the accounting table named by NomeContabilità (default
' Partitadoppia) so that each transaction's debit and credit columns net to zero. Each method
' groups rows by NumeroTransazione and idsede over the shared cn connection and keeps only groups
' with a nonzero debit-minus-credit sum. For each such group it opens the largest single debit or
' credit row through the shared recordset rrcd13 on its own connection Cnk, and adds the whole
' difference to that row. CheckDifference balances the rendiconto columns for a project and date
' range and drives form progress bars. CheckDifferenceNTransazione balances the euro
' deposit/withdrawal columns of one transaction. CheckDifferenceReportNTransazione first copies
' euro amounts into the rendiconto columns and then balances those, and all three overwrite the
' module-wide sql, P and PP.
Imports ADODB

Partial Module GestionecambiProgetto

    ''' <summary>
    ''' Balances DareRendiconto against AvereRendiconto for every transaction/site pair of project
    ''' C_Progetto whose chosen date falls in DataInizio..DataFine, showing progress on whichever
    ''' report form is loaded.
    ''' </summary>
    Public Sub CheckDifference(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean,
                               ByRef Option5 As Boolean, ByRef C_Progetto As Double)
        Dim Rk As Recordset
        Dim Cnk As Connection

        ' When IsNt reports no table name, the default is stored back into the shared
        ' NomeContabilità, so later calls see it too.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim Data_d_elaborazione As String = DataStartElaborazioneCambi()

        Rk = New Recordset
        ' Cnk is used only for the per-group correction recordsets, while the grouping query below
        ' runs on the shared cn connection.
        Cnk = New Connection
        Cnk.Open(ConnServer & "Database=" & Nome_Db)

        sql = "SELECT "
        sql = sql & vbCrLf & " sum(DareRendiconto-AvereRendiconto) as differenza," 'palese
        sql = sql & vbCrLf & " NumeroTransazione," 'palese
        sql = sql & vbCrLf & " idsede" 'palese
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " " 'palese
        sql = sql & vbCrLf & " where " 'palese

        sql = sql & vbCrLf & " ( " 'palese
        ' Option5 picks DataReport instead of datatransazione as the date filtered, and BETWEEN
        ' includes both ends of the range.
        If Option5 Then
            sql = sql & vbCrLf + "DataReport " 'palese
        Else
            sql = sql & vbCrLf + "datatransazione " 'palese
        End If
        sql = sql & vbCrLf + " between " 'palese
        sql = sql & StringaData(DataInizio) 'palese
        sql = sql + vbCrLf + " AND " 'palese
        sql = sql & StringaData(DataFine) 'palese
        sql = sql + vbCrLf + " ) " 'palese
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto  'palese
        ' Stringa_Unione is appended inside the same parentheses as the project test, so whatever
        ' it adds is combined with that test before the outer AND with the date range.
        If S_Unione = True Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & ")"
        sql = sql + vbCrLf + " group BY " 'palese
        sql = sql + vbCrLf + " NumeroTransazione," 'palese
        sql = sql + vbCrLf + " idsede" 'palese
        ' The two HAVING tests drop groups whose sum is exactly zero and groups whose sum is NULL,
        ' because a NULL comparison is never true, so only unbalanced transactions come back.
        sql = sql + vbCrLf + " having" 'palese
        sql = sql + vbCrLf + " sum(DareRendiconto-AvereRendiconto) > 0 " 'palese
        sql = sql + vbCrLf + " or " 'palese
        sql = sql + vbCrLf + " sum(DareRendiconto-AvereRendiconto) < 0 " 'palese
        sql = sql + vbCrLf + " ORDER BY " 'palese
        sql = sql + vbCrLf + " NumeroTransazione," 'palese
        sql = sql + vbCrLf + " idsede" 'palese

        ' A keyset cursor is needed so that RecordCount is known after MoveLast below.
        Rk.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        P = 0
        PP = 0
        If Not Rk.EOF Then
            Rk.MoveLast()
            P = Rk.RecordCount
            ' P is each group's share of a 10000-step scale; with 3 groups it is 3333.333333, and
            ' with 4 groups it is 2500.
            P = Math.Round(10000 / P, 6)
            Rk.MoveFirst()
        End If

        ' Only the first loaded form in this chain gets its bars shown; ProgressBar2 is made
        ' visible but this method never sets its value.
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("CambiReportApplica") = True Then
            CambiReportApplica.ProgressBar1.Visible = True
        End If

        Dim N_Reg As Integer
        Dim C_Sede As Integer
        Dim DifferenzaX As Decimal
        DifferenzaX = 0
        If Rk.EOF = True Then
        Else
            While Rk.EOF = False
                N_Reg = Rk.Fields("numerotransazione").Value
                C_Sede = Rk.Fields("idsede").Value
                DifferenzaX = Rk.Fields("Differenza").Value
                If IsNothing.IsNt(DifferenzaX) = False Then
                    sql = "select idtransazione, "
                    ' A negative sum means credits exceed debits. With debits of 100.00 and
                    ' credits of 100.03 the difference is -0.03, so the largest positive debit row
                    ' is raised by 0.03.
                    If DifferenzaX < 0 Then
                        sql = sql & vbCrLf + " DareRendiconto"
                        sql = sql + vbCrLf + " from " & NomeContabilità
                        sql = sql + vbCrLf + " where "
                        sql = sql + vbCrLf + " NumeroTransazione = " & N_Reg
                        sql = sql + vbCrLf + " and idsede = " & C_Sede
                        sql = sql + vbCrLf + " and DareRendiconto > 0 and not DareRendiconto is null "
                        ' Descending order puts the largest debit first, so the correction lands
                        ' on one row, the biggest.
                        sql = sql + vbCrLf + " order by DareRendiconto desc"

                        rrcd13.Open(sql, Cnk, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            ' Multiplying by -1 turns the negative difference into the positive
                            ' amount added; the edited recordset is then handed to Cn_rrcd1Update.
                            rrcd13.Fields("DareRendiconto").Value = rrcd13.Fields("DareRendiconto").Value + (DifferenzaX * -1)
                            Cn_rrcd1Update(rrcd13)
                        End If
                    Else
                        ' A positive sum means debits exceed credits. With a debit of 50.02 and
                        ' credits of 30 and 20 the difference is 0.02, so the largest credit, 30,
                        ' becomes 30.02.
                        sql = sql & vbCrLf + " AvereRendiconto"
                        sql = sql + vbCrLf + " from " & NomeContabilità
                        sql = sql + vbCrLf + " where "
                        sql = sql + vbCrLf + " NumeroTransazione = " & N_Reg
                        sql = sql + vbCrLf + " and idsede = " & C_Sede
                        sql = sql + vbCrLf + " and AvereRendiconto <> 0 and not AvereRendiconto is null"
                        sql = sql + vbCrLf + " order by AvereRendiconto desc "

                        rrcd13.Open(sql, Cnk, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            rrcd13.Fields("AvereRendiconto").Value = rrcd13.Fields("AvereRendiconto").Value + (DifferenzaX)
                            Cn_rrcd1Update(rrcd13)
                        End If
                    End If
                    ' rrcd13 is a shared recordset reopened for every group, and ADO refuses to
                    ' open a recordset that is still open, so it must be closed before the next
                    ' iteration.
                    rrcd13.Close()
                End If
                ' From here on, runtime errors in this method are skipped, including any raised by
                ' the progress bar assignments and the final Close calls.
                On Error Resume Next
                PP = PP + P
                ' The wrap keeps PP within 10000 even when rounding of P pushes the running total
                ' past it.
                If PP > 10000 Then
                    PP = P
                End If

                ' When Gestione_BudgetTabUn is loaded, no bar is updated even if one of the other
                ' forms is also loaded.
                If TreatForms.IsLd("Gestione_BudgetTabUn") = True Then
                ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiReportApplica") = True Then
                    CambiReportApplica.ProgressBar1.Value = PP
                End If

                Rk.MoveNext()
            End While
        End If
        ' The grouping recordset is closed on the shared cn, while Cnk, opened by this method, is
        ' closed here as well.
        Rk.Close()
        Cnk.Close()
    End Sub

    ''' <summary>
    ''' Balances Eurodepositi against Europrelievi for the single transaction N_Reg at site C_sede,
    ''' using the same largest-row correction as CheckDifference but without showing progress.
    ''' </summary>
    Public Sub CheckDifferenceNTransazione(ByRef N_Reg As Double, ByVal C_sede As Double)
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        ' Because this comes first, a failure in opening Cnk or running either query is skipped
        ' silently and execution continues with the next statement.
        On Error Resume Next
        Dim Rk As Recordset
        Dim Cnk As Connection

        Rk = New Recordset
        Cnk = New Connection
        Cnk.Open(ConnServer & "Database=" & Nome_Db)

        sql = "SELECT "
        ' The filters pin one transaction and site, so at most one group is returned, and only if
        ' its deposits minus withdrawals is nonzero.
        sql = sql & vbCrLf & " sum(Eurodepositi-Europrelievi) as differenza," 'palese
        sql = sql & vbCrLf & " NumeroTransazione," 'palese
        sql = sql & vbCrLf & " idsede" 'palese
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " " 'palese
        sql = sql & vbCrLf & " where " 'palese
        sql = sql & vbCrLf + " numerotransazione = " & " " & N_Reg 'palese
        sql = sql & vbCrLf + " AND " 'palese
        sql = sql & vbCrLf + " idsede = " & C_sede 'palese
        sql = sql + vbCrLf + " group BY " 'palese
        sql = sql + vbCrLf + " NumeroTransazione," 'palese
        sql = sql + vbCrLf + " idsede" 'palese
        sql = sql + vbCrLf + " having" 'palese
        sql = sql + vbCrLf + " sum(Eurodepositi-Europrelievi) > 0 " 'palese
        sql = sql + vbCrLf + " or " 'palese
        sql = sql + vbCrLf + " sum(Eurodepositi-Europrelievi) < 0 " 'palese
        sql = sql + vbCrLf + " ORDER BY " 'palese
        sql = sql + vbCrLf + " NumeroTransazione," 'palese
        sql = sql + vbCrLf + " idsede" 'palese

        Rk.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' P and PP are module-wide, so this call resets any progress total left by another method,
        ' although nothing here displays them.
        P = 0
        PP = 0
        If Not Rk.EOF Then
            Rk.MoveLast()
            P = Rk.RecordCount
            P = Math.Round(10000 / P, 6)
            Rk.MoveFirst()
        End If

        Dim N_Reg1 As Integer
        Dim C_Sede1 As Integer
        Dim differenza As Decimal
        differenza = 0
        If Rk.EOF = True Then
        Else
            While Rk.EOF = False
                N_Reg1 = Rk.Fields("numerotransazione").Value
                C_Sede1 = Rk.Fields("idsede").Value
                differenza = Rk.Fields("Differenza").Value
                If IsNothing.IsNt(differenza) = False Then
                    sql = "select idtransazione,"
                    ' With deposits below withdrawals by 5.00, the difference is -5.00 and the
                    ' largest positive Eurodepositi row is raised by 5.00.
                    If differenza < 0 Then
                        sql = sql & vbCrLf + " Eurodepositi"
                        sql = sql + vbCrLf + " from " & NomeContabilità
                        sql = sql + vbCrLf + " where "
                        sql = sql + vbCrLf + " NumeroTransazione = " & N_Reg1
                        sql = sql + vbCrLf + " and idsede = " & C_Sede1
                        sql = sql + vbCrLf + " and Eurodepositi > 0 and not Eurodepositi is null "
                        sql = sql + vbCrLf + " order by Eurodepositi desc"

                        rrcd13.Open(sql, Cnk, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            rrcd13.Fields("Eurodepositi").Value = rrcd13.Fields("Eurodepositi").Value + (differenza * -1)
                            Cn_rrcd1Update(rrcd13)
                        End If
                    Else
                        ' With deposits above withdrawals, the largest nonzero EuroPrelievi row
                        ' absorbs the whole positive difference.
                        sql = sql & vbCrLf + " EuroPrelievi"
                        sql = sql + vbCrLf + " from " & NomeContabilità
                        sql = sql + vbCrLf + " where "
                        sql = sql + vbCrLf + " NumeroTransazione = " & N_Reg1
                        sql = sql + vbCrLf + " and idsede = " & C_Sede1
                        sql = sql + vbCrLf + " and EuroPrelievi <> 0 and not EuroPrelievi is null"
                        sql = sql + vbCrLf + " order by EuroPrelievi desc "

                        rrcd13.Open(sql, Cnk, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            rrcd13.Fields("EuroPrelievi").Value = rrcd13.Fields("EuroPrelievi").Value + (differenza)
                            Cn_rrcd1Update(rrcd13)
                        End If
                    End If
                    rrcd13.Close()
                End If
                On Error Resume Next
                PP = PP + P
                If PP > 10000 Then
                    PP = P
                End If

                Rk.MoveNext()
            End While
        End If

        ' Both the grouping recordset and the private Cnk are closed whether or not a correction
        ' was made.
        Rk.Close()
        Cnk.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Realigns the rendiconto columns of one transaction and site with its euro amounts for dates
    ''' after F_DataBilancio, then balances DareRendiconto against AvereRendiconto as
    ''' CheckDifference does.
    ''' </summary>
    Public Sub CheckDifferenceReportNTransazione(ByRef N_Reg As Double, ByVal C_sede As Double)
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        On Error Resume Next
        Dim Rk As Recordset
        Dim Cnk As Connection

        Rk = New Recordset
        Cnk = New Connection
        Cnk.Open(ConnServer & "Database=" & Nome_Db)

        ' Only rows whose Isovaluta matches 'euro' are touched, since LIKE without wildcards acts
        ' as an equality match. Rows where either column is NULL are also skipped, because NOT
        ' applied to a NULL comparison is not true.
        sql = " Update " & NomeContabilità & " set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' and not AvereRendiconto = EuroPrelievi "
        sql = sql + vbCrLf + " and"
        sql = sql + vbCrLf + " ( datatransazione " 'palese
        ' The strict greater-than leaves rows dated on F_DataBilancio itself unchanged.
        sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio)
        sql = sql + vbCrLf + ") " 'palese
        sql = sql & vbCrLf & " and " 'palese
        sql = sql & vbCrLf + " numerotransazione = " & " " & N_Reg 'palese
        sql = sql & vbCrLf + " AND " 'palese
        sql = sql & vbCrLf + " idsede = " & C_sede 'palese
        cn.Execute(sql)

        ' These two updates run before the grouping query, so the difference computed below
        ' reflects the copied euro amounts and not the earlier rendiconto values.
        sql = " Update " & NomeContabilità & " set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
        sql = sql + vbCrLf + " and"
        sql = sql + vbCrLf + " ( datatransazione " 'palese
        sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio)
        sql = sql + vbCrLf + ") " 'palese
        sql = sql & vbCrLf & " and " 'palese
        sql = sql & vbCrLf + " numerotransazione = " & " " & N_Reg 'palese
        sql = sql & vbCrLf + " AND " 'palese
        sql = sql & vbCrLf + " idsede = " & C_sede 'palese
        cn.Execute(sql)

        ' This is the same grouping as in CheckDifference but restricted to the one transaction
        ' and site, so at most one unbalanced group is corrected.
        sql = "SELECT "
        sql = sql & vbCrLf & " sum(DareRendiconto-AvereRendiconto) as differenza," 'palese
        sql = sql & vbCrLf & " NumeroTransazione," 'palese
        sql = sql & vbCrLf & " idsede" 'palese
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " " 'palese
        sql = sql & vbCrLf & " where " 'palese
        sql = sql & vbCrLf + " numerotransazione = " & " " & N_Reg 'palese
        sql = sql & vbCrLf + " AND " 'palese
        sql = sql & vbCrLf + " idsede = " & C_sede 'palese
        sql = sql + vbCrLf + " group BY " 'palese
        sql = sql + vbCrLf + " NumeroTransazione," 'palese
        sql = sql + vbCrLf + " idsede" 'palese
        sql = sql + vbCrLf + " having" 'palese
        sql = sql + vbCrLf + " sum(DareRendiconto-AvereRendiconto) > 0 " 'palese
        sql = sql + vbCrLf + " or " 'palese
        sql = sql + vbCrLf + " sum(DareRendiconto-AvereRendiconto) < 0 " 'palese
        sql = sql + vbCrLf + " ORDER BY " 'palese
        sql = sql + vbCrLf + " NumeroTransazione," 'palese
        sql = sql + vbCrLf + " idsede" 'palese

        Rk.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        If Not Rk.EOF Then
            Rk.MoveLast()
            P = Rk.RecordCount
            P = Math.Round(10000 / P, 6)
            Rk.MoveFirst()
        End If

        Dim N_Reg1 As Integer
        Dim C_Sede1 As Integer
        Dim differenza As Decimal
        differenza = 0
        If Rk.EOF = True Then
        Else
            While Rk.EOF = False
                N_Reg1 = Rk.Fields("numerotransazione").Value
                C_Sede1 = Rk.Fields("idsede").Value
                differenza = Rk.Fields("Differenza").Value
                If IsNothing.IsNt(differenza) = False Then
                    sql = "select idtransazione,"
                    If differenza < 0 Then
                        sql = sql & vbCrLf + " DareRendiconto"
                        sql = sql + vbCrLf + " from " & NomeContabilità
                        sql = sql + vbCrLf + " where "
                        sql = sql + vbCrLf + " NumeroTransazione = " & N_Reg1
                        sql = sql + vbCrLf + " and idsede = " & C_Sede1
                        sql = sql + vbCrLf + " and DareRendiconto > 0 and not DareRendiconto is null "
                        sql = sql + vbCrLf + " order by DareRendiconto desc"

                        rrcd13.Open(sql, Cnk, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            ' Adding the negated difference to the largest debit, for example 0.04
                            ' when credits exceed debits by 0.04, makes the group net to zero.
                            rrcd13.Fields("DareRendiconto").Value = rrcd13.Fields("DareRendiconto").Value + (differenza * -1)
                            Cn_rrcd1Update(rrcd13)
                        End If
                    Else
                        sql = sql & vbCrLf + " AvereRendiconto"
                        sql = sql + vbCrLf + " from " & NomeContabilità
                        sql = sql + vbCrLf + " where "
                        sql = sql + vbCrLf + " NumeroTransazione = " & N_Reg1
                        sql = sql + vbCrLf + " and idsede = " & C_Sede1
                        sql = sql + vbCrLf + " and AvereRendiconto <> 0 and not AvereRendiconto is null"
                        sql = sql + vbCrLf + " order by AvereRendiconto desc "

                        rrcd13.Open(sql, Cnk, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            ' A positive difference is added to the largest nonzero credit, so the
                            ' rendiconto columns can end up differing from the euro amounts copied
                            ' above by that amount.
                            rrcd13.Fields("AvereRendiconto").Value = rrcd13.Fields("AvereRendiconto").Value + (differenza)
                            Cn_rrcd1Update(rrcd13)
                        End If
                    End If
                    rrcd13.Close()
                End If
                On Error Resume Next
                ' PP is advanced even though this method shows no progress bar, leaving its value
                ' in the shared field for later readers.
                PP = PP + P
                If PP > 10000 Then
                    PP = P
                End If

                Rk.MoveNext()
            End While
        End If

        ' Any errors from these Close calls are skipped by the earlier On Error Resume Next.
        Rk.Close()
        Cnk.Close()
        Exit Sub
    End Sub

End Module
