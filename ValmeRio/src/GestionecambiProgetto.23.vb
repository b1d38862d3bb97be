' Applies foreign-currency movements to tables whose names are suffixed with NomePc, reading and
' writing through the shared recordsets rrcd1 and rrcd2 over the connection cn. CambiValutaFiFo
' takes each withdrawal and uses up the unused balance of earlier deposits in the same currency,
' oldest first. It then rebuilds residual balances and rates with set-based updates.
' ConvertiPDFifo applies the rate on each Uscite row to the matching unfinalised rows of the table
' named by NomeContabilità. Progress goes to the bars of the first loaded report form, and to none
' when Gestione_BudgetTabUn is loaded.
Imports ADODB

Partial Module GestionecambiProgetto


    ''' <summary>
    ''' Matches each foreign-currency withdrawal, oldest first, against earlier deposits of the same
    ''' currency, then recomputes every row's leftover balance and exchange rate. Any error shows
    ''' a message and ends the run without recomputing the balances.
    ''' </summary>
    Private Sub CambiValutaFiFo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_ValutaDest As Double)

        On Error GoTo ChiudiTutto

        Dim EuroCambia As Double
        Dim EuroCambiaResiduo As Double

        ' Uses the shared rrcd1 object instead of creating a recordset. It is closed and the local
        ' reference released once the outer loop ends.
        Dim RsDepositiUscite As ADODB.Recordset = rrcd1


        Dim Id As Double

        ' A keyset cursor is opened so that RecordCount is valid after MoveLast. This count sizes
        ' the progress step.
        RsDepositiUscite.Open("select * from entrate" & NomePc & " where uscite > 0 and idValuta > 1001 order by data", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        If RsDepositiUscite.EOF = False Then
            RsDepositiUscite.MoveLast()
            P = RsDepositiUscite.RecordCount
            ' The step is scaled to 10000 over the withdrawal count. For example, 3 withdrawals
            ' give P = 3333.333333.
            P = Math.Round(10000 / P, 6)
            RsDepositiUscite.MoveFirst()
        End If
        If IsLd("Gestione_BudgetTabUn") Then
        Else
            If IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
                Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
            Else
                If IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
                    Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
                End If
            End If
        End If


        While RsDepositiUscite.EOF = False
            If RsDepositiUscite.EOF Then GoTo Piesce

            ' ResiduoValuta and ResiduoEuro hold the part of this withdrawal still to be matched,
            ' in currency and in euro. The inner loop reduces them deposit by deposit.
            ResiduoValuta = RsDepositiUscite.Fields("Uscite").Value
            ResiduoEuro = RsDepositiUscite.Fields("usciteeuro").Value

            Id = RsDepositiUscite.Fields("IdValuta").Value
            C_Conto = RsDepositiUscite.Fields("idconto").Value


            sql = "select * from entrate" & NomePc

            sql = sql & vbCrLf & " where "


            sql = sql & vbCrLf & " idValuta = " & Id


            sql = sql & vbCrLf & " and entrate - uscite > 0 "

            ' Candidates have the same currency and an unused balance, and are dated on or
            ' before the current withdrawal. They are consumed oldest first.
            sql = sql & vbCrLf & " and data <= " & StringaData(RsDepositiUscite.Fields("data").Value)

            sql = sql & vbCrLf & " order by data"


            On Error GoTo ChiudiTutto

            ' rrcd2 is reused for every withdrawal, so it must be closed at Prossimorecord before
            ' the next Open.
            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' A withdrawal with no earlier open deposit in its currency stays unmatched. The jump
            ' still closes rrcd2 and advances the outer bar.
            If rrcd2.EOF Then GoTo Prossimorecord

            P1 = 0
            PP1 = 0
            If rrcd2.EOF = False Then
                rrcd2.MoveLast()
                P1 = rrcd2.RecordCount
                P1 = Math.Round(10000 / P1, 6)
                rrcd2.MoveFirst()
            End If

            While rrcd2.EOF = False
                ' Matching stops once IsNt(ResiduoValuta) is true, and later deposits are left
                ' untouched.
                If IsNt(ResiduoValuta) Then
                    Exit While
                End If
                Select Case rrcd2.Fields("Entrate").Value
                    ' The deposit covers the whole remainder. The remainder is added to its
                    ' Uscite, and the withdrawal's remaining euro is added to its usciteeuro.
                    Case Is > rrcd2.Fields("Uscite").Value + ResiduoValuta

                        EuroCambiaResiduo = ResiduoValuta
                        EuroCambia = ResiduoEuro

                        rrcd2.Fields("Uscite").Value = rrcd2.Fields("Uscite").Value + ResiduoValuta
                        rrcd2.Fields("usciteeuro").Value = rrcd2.Fields("usciteeuro").Value + ResiduoEuro


                        ResiduoValuta = 0
                        ResiduoEuro = 0
                    Case Is = rrcd2.Fields("Uscite").Value + ResiduoValuta



                        EuroCambiaResiduo = ResiduoValuta
                        EuroCambia = ResiduoEuro

                        rrcd2.Fields("Uscite").Value = rrcd2.Fields("Uscite").Value + ResiduoValuta
                        rrcd2.Fields("usciteeuro").Value = rrcd2.Fields("usciteeuro").Value + ResiduoEuro

                        ResiduoValuta = 0
                        ResiduoEuro = 0
                    ' The deposit is exhausted. For example, a withdrawal of 500 (400 euro)
                    ' against a deposit with 300 in and 100 out (240 and 80 euro) leaves 300 and
                    ' 240 to carry to the next deposit.
                    Case Else
                        EuroCambiaResiduo = ResiduoValuta - (rrcd2.Fields("Entrate").Value - rrcd2.Fields("Uscite").Value)
                        EuroCambia = ResiduoEuro - (rrcd2.Fields("entrateeuro").Value - rrcd2.Fields("usciteeuro").Value)

                        ' This is Uscite + Entrate - Uscite, so Uscite becomes Entrate and the
                        ' deposit's free balance becomes zero. The euro line does the same.
                        rrcd2.Fields("Uscite").Value = rrcd2.Fields("Uscite").Value + rrcd2.Fields("Entrate").Value - rrcd2.Fields("Uscite").Value
                        rrcd2.Fields("usciteeuro").Value = rrcd2.Fields("usciteeuro").Value + rrcd2.Fields("entrateeuro").Value - rrcd2.Fields("usciteeuro").Value


                        ResiduoValuta = EuroCambiaResiduo
                        ResiduoEuro = EuroCambia
                        EuroCambiaResiduo = 0
                        EuroCambia = 0
                End Select

                ' Each deposit row is saved as soon as it is changed. A failure here jumps to
                ' ChiudiTutto with the edit still pending.
                rrcd2.Update()
                PP1 = PP1 + P1
                ' Rounding can push the running total past 10000. In that case the bar restarts at
                ' one step instead of going over the scale.
                If PP1 > 10000 Then
                    PP1 = P1
                End If
                If IsLd("Gestione_BudgetTabUn") Then
                Else
                    If IsLd("Gestione_BudgetReportAndSAL") Then
                        Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP1
                    Else
                        If IsLd("Gestione_BudgetReportAndSALExtra") Then
                            Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP1
                        End If
                    End If
                End If
                rrcd2.MoveNext()

            End While


Prossimorecord:
            rrcd2.Close()


            PP = PP + P
            If PP > 10000 Then
                PP = P
            End If
            If IsLd("Gestione_BudgetTabUn") Then
            Else
                If IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
                Else
                    If IsLd("Gestione_BudgetReportAndSALExtra") Then
                        Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
                    End If
                End If
            End If

            ' The remainder is reset after moving on. Any part that no deposit could cover is
            ' dropped.
            RsDepositiUscite.MoveNext()
            ResiduoValuta = 0
            ResiduoEuro = 0

        End While
        RsDepositiUscite.Close()
        RsDepositiUscite = Nothing
        GoTo Piesce

ChiudiTutto:


        MsgBox(Err.Description)
        ' A failed Update leaves rrcd2's edit pending, and Close_rrcd cannot close it then.
        ChiudiRecordset(rrcd2)
        Close_rrcd()
        Exit Sub



Piesce:


        ' Residuals are recomputed from the updated in and out totals for every row of the table,
        ' not only the rows matched above.
        cn.Execute("update entrate" & NomePc & " set residuo = entrate-uscite")
        cn.Execute("update entrate" & NomePc & " set residuoeuro = entrateeuro-usciteeuro")
        ' This removes every row with no currency balance left, fully consumed deposits included.
        ' It runs after residuo is filled in and before the rate is computed.
        cn.Execute("delete from entrate" & NomePc & " where residuo =0")
        ' The rate is currency per euro, for example 800 / 640 = 1.25. Rows with a zero euro
        ' residual are skipped to avoid dividing by zero.
        cn.Execute("update entrate" & NomePc & " set tassoresiduo = residuo/residuoeuro where not residuoeuro=0")



    End Sub


    ''' <summary>
    ''' Only calls Close_rrcd. If that fails, the message is shown and Resume Next continues at Exit
    ''' Sub.
    ''' </summary>
    Private Sub DebitiFifo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)

        On Error GoTo ChiudiTutto

        Close_rrcd()

        Exit Sub
ChiudiTutto:

        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub ConvertiPDFifo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)

        On Error GoTo ChiudiTutto

        Dim RsEntrateUscite As ADODB.Recordset

        RsEntrateUscite = rrcd1

        ' Each Uscite row with a euro amount carries, in idoriginefifo and Tasso, the transaction
        ' and rate to apply to the ledger.
        RsEntrateUscite.Open("select * from Uscite" & NomePc & " where usciteeuro >0 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        P1 = 0
        PP1 = 0
        If RsEntrateUscite.EOF = False Then
            RsEntrateUscite.MoveLast()
            ' This bar uses a scale of 100, not 10000. For example, 4 rows give steps of 25.
            P = 100 / RsEntrateUscite.RecordCount
            RsEntrateUscite.MoveFirst()
        End If


        While RsEntrateUscite.EOF = False

            sql = "select * from "

            sql = sql & vbCrLf & " " & NomeContabilità & " B "

            ' Only ledger rows with definito 0 or null are rewritten. Finalised rows keep their
            ' euro values.
            sql = sql & vbCrLf & " where B.numerotransazionetemp = " & RsEntrateUscite.Fields("idoriginefifo").Value
            sql = sql & vbCrLf & " and (definito= 0 or definito is null)"

            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            While rrcd2.EOF = False

                ' Currency amounts are converted to euro at two decimals. For example, 125 at a
                ' rate of 1.25 gives 100.00.
                rrcd2.Fields("eurodepositi").Value = Math.Round((rrcd2.Fields("importodepositi").Value) / RsEntrateUscite.Fields("Tasso").Value, 2)
                rrcd2.Fields("europrelievi").Value = Math.Round((rrcd2.Fields("importoprelievi").Value) / RsEntrateUscite.Fields("Tasso").Value, 2)
                ' The report debit and credit columns copy the euro values just assigned, before
                ' Update saves the row.
                rrcd2.Fields("Darerendiconto").Value = rrcd2.Fields("eurodepositi").Value
                rrcd2.Fields("AvereRendiconto").Value = rrcd2.Fields("europrelievi").Value
                rrcd2.Fields("TassoCambio").Value = RsEntrateUscite.Fields("Tasso").Value


                rrcd2.Update()

                rrcd2.MoveNext()
            End While
            rrcd2.Close()
            ' The check runs before adding the step. After a wrap, the bar therefore shows twice
            ' the step.
            If (PP + P) > 100 Then
                PP = P
            End If
            PP = PP + P

            If IsLd("Gestione_BudgetTabUn") Then
            Else
                If IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP

                Else
                    If IsLd("Gestione_BudgetReportAndSALExtra") Then
                        Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP

                    End If
                End If
            End If

            RsEntrateUscite.MoveNext()

        End While
        RsEntrateUscite.Close()
        RsEntrateUscite = Nothing

        Exit Sub
ChiudiTutto:


        MsgBox(Err.Description)
        ' Every error shows its message, and execution continues after the failing statement. Both
        ' loops keep going, and a failed row is left unconverted.
        Resume Next

    End Sub
End Module
