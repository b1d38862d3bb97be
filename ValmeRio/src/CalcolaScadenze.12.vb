' Builds the installment schedule for every record in the AltriDebiti table and writes one row per
' installment into AltridebitiPagamenti. For each debt it resolves the payment condition, which
' supplies the number of installments and a day offset per installment, plus optional fixed due
' days and excluded months from CondizioniPagamentoDecorrenza. Each due date starts from the issue
' date, adds the offset as whole months plus leftover days, snaps to the next fixed due day and
' skips excluded months. Installment rows are matched by debt and installment number and then
' updated or added, and surplus rows are deleted. The recordsets rrcd0 to rrcd4, IDPagamento and
' Giorno are module-level state shared with the rest of the module.
Partial Module CalcolaScadenze
    Public Sub Calcola_AltreScadenze_Da_File()

        Dim r, K, Tout, Counter As Short
        Dim I As Integer
        Dim d, E As Short
        Dim S1, S2, S3, S5 As Short
        Dim w5 As Short
        Dim ww, mese, anno As Short
        Dim mese1, mese2, mese3 As Short

        Dim Tmp, PrimaScadenza As Date

        Dim Importo, Y As Double

        Dim cn As New ADODB.Connection
        Dim sSql6, sSQL5, sSql8, sSQL As String


        On Error GoTo Errore
        ' The connection string is the server connection string from ApriDbSede with the database
        ' name appended.
        cn.Open(ApriDbSede.ConnServer & "database=" & ApriDbSede.Nome_Db)


        sSQL5 = "AltriDebiti"
        ' Whole tables are opened by name with keyset cursors and pessimistic locks, so rows can
        ' be filtered, edited, added and deleted in place; the payments recordset rrcd1 relies on
        ' this most.
        rrcd0.Open(sSQL5, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        sSql6 = "CondizioniPagamentoDecorrenza"
        rrcd3.Open(sSql6, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        sSql8 = "select * from CondizioniPagamento "
        rrcd2.Open(sSql8, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        sSQL = "AltridebitiPagamenti"
        rrcd1.Open(sSQL, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' MoveLast fills the keyset so RecordCount is accurate, and MoveFirst then rewinds; the
        ' main loop depends on rrcd0 starting at its first record.
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            I = rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        If rrcd2.EOF = False Then
            rrcd2.MoveLast()
            E = rrcd2.RecordCount
            rrcd2.MoveFirst()
        End If

        If rrcd3.EOF = False Then
            rrcd3.MoveLast()
            K = rrcd3.RecordCount
            rrcd3.MoveFirst()
        End If

        While rrcd0.EOF = False

            IDPagamento = rrcd0.Fields("IDPagamento").Value

            ' A debt with no payment condition falls back to condition 4.
            If IsNt(IDPagamento) = True Then IDPagamento = 4

            ' If no condition has this ID, the ID becomes 4 and the filter is tried again, so the
            ' IDPagamento later written to the installments is one that was actually found.
            Do
                rrcd2.Filter = "idpagamento = " & IDPagamento
                If rrcd2.EOF = True Then IDPagamento = 4 Else Exit Do
            Loop

            rrcd2.MoveFirst()
            r = rrcd2.Fields("NrRate").Value
            ' A zero or negative installment count becomes a single installment, which also keeps
            ' the amount division below from dividing by zero.
            If r <= 0 Then r = 1

            ' The fixed due days and excluded months are read only when the condition has a
            ' decorrenza; otherwise these variables are not reset and keep the values from the
            ' previously processed debt, or zero for the first one.
            If IsNt(rrcd2.Fields("IDDecorrenza").Value) = False Then
                rrcd3.Filter = "iddecorrenza = " & rrcd2.Fields("IDDecorrenza").Value
                rrcd3.MoveFirst()
                Giorno = rrcd3.Fields("GiornoScadenza").Value
                S1 = rrcd3.Fields("GiornoScadenza1").Value
                S2 = rrcd3.Fields("GiornoScadenza2").Value
                S3 = rrcd3.Fields("GiornoScadenza3").Value
                If IsNt(rrcd3.Fields("mese1").Value) = False Then mese1 = rrcd3.Fields("mese1").Value Else mese1 = 0
                If IsNt(rrcd3.Fields("mese2").Value) = False Then mese2 = rrcd3.Fields("mese2").Value Else mese2 = 0
                If IsNt(rrcd3.Fields("mese3").Value) = False Then mese3 = rrcd3.Fields("mese3").Value Else mese3 = 0
            End If

            ' Rebuilding the date with DateSerial drops any time part of the issue date.
            PrimaScadenza = DateSerial(Year(rrcd0.Fields("DataEmissione").Value), Month(rrcd0.Fields("DataEmissione").Value), Day(rrcd0.Fields("DataEmissione").Value))

            ' Requery makes rows added for earlier debts visible before the payments are filtered
            ' to this debt.
            rrcd1.Requery()
            rrcd1.Filter = "iddebito = " & rrcd0.Fields("idDebito").Value
            For S5 = 1 To r

                Tout = S5

                ' Installments 1 to 12 take their day offset from Scadenza1 to Scadenza12 and
                ' installment 13 uses Oltre12; for a higher installment number Counter keeps its
                ' previous value.
                If S5 = 1 Then
                    Counter = rrcd2.Fields("Scadenza1").Value
                ElseIf S5 = 2 Then
                    Counter = rrcd2.Fields("Scadenza2").Value
                ElseIf S5 = 3 Then
                    Counter = rrcd2.Fields("Scadenza3").Value
                ElseIf S5 = 4 Then
                    Counter = rrcd2.Fields("Scadenza4").Value
                ElseIf S5 = 5 Then
                    Counter = rrcd2.Fields("Scadenza5").Value
                ElseIf S5 = 6 Then
                    Counter = rrcd2.Fields("Scadenza6").Value
                ElseIf S5 = 7 Then
                    Counter = rrcd2.Fields("Scadenza7").Value
                ElseIf S5 = 8 Then
                    Counter = rrcd2.Fields("Scadenza8").Value
                ElseIf S5 = 9 Then
                    Counter = rrcd2.Fields("Scadenza9").Value
                ElseIf S5 = 10 Then
                    Counter = rrcd2.Fields("Scadenza10").Value
                ElseIf S5 = 11 Then
                    Counter = rrcd2.Fields("Scadenza11").Value
                ElseIf S5 = 12 Then
                    Counter = rrcd2.Fields("Scadenza12").Value
                ElseIf S5 = 13 Then
                    Counter = rrcd2.Fields("Oltre12").Value
                End If

                ' The day offset is turned into whole 30-day months with integer division, and the
                ' remainder becomes extra days; for example, Counter 45 gives 540 \ 360 = 1 month
                ' and d = 15, and Counter 60 gives 2 months and d = 0.
                If Counter <> 0 Then
                    ww = (12 * Counter) \ 360
                End If

                d = Counter - (ww * 30)
                w5 = Day(PrimaScadenza)
                mese = Month(PrimaScadenza)
                anno = Year(PrimaScadenza)
                ' Days and months are added separately. A day past 31 rolls into the next month by
                ' subtracting 31, whatever the month's real length; for example, the 20th plus 15
                ' days gives 35, which becomes the 4th of the following month.
                w5 += d
                mese += ww
                Select Case w5
                    Case Is > 31
                        w5 = w5 - 31
                        mese = mese + 1
                End Select

                ' Only a single wrap past December is done here, moving into the next year.
                Select Case mese
                    Case Is > 12
                        mese = mese - 12
                        anno = anno + 1
                End Select

                ' The excluded months are checked in this order, and each match pushes the date
                ' one month later, so a chain is skipped entirely; for example, with mese1 = 8 and
                ' mese2 = 9, August becomes October. The month can reach 13 here, and the wrap at
                ' Prox handles that.
                Select Case mese
                    Case Is = mese1
                        mese = mese + 1
                End Select

                Select Case mese
                    Case Is = mese2
                        mese = mese + 1
                End Select

                Select Case mese
                    Case Is = mese3
                        mese = mese + 1
                End Select

                ' Without fixed due days, the computed day is kept as it is.
                If Giorno = 0 And S1 = 0 And S2 = 0 And S3 = 0 Then
                Else

                    ' With all four due days set, the day rises to the first due day not before
                    ' it. A day past S3 moves to Giorno of the next month, again skipping excluded
                    ' months. For example, with Giorno 5, S1 10, S2 20 and S3 30, day 12 becomes
                    ' 20 and day 31 becomes the 5th of the next month.
                    If Giorno <> 0 And S1 <> 0 And S2 <> 0 And S3 <> 0 Then

                        Select Case w5
                            Case Is <= Giorno
                                w5 = Giorno
                            Case Giorno + 1 To S1
                                w5 = S1
                            Case S1 + 1 To S2
                                w5 = S2
                            Case S2 + 1 To S3
                                w5 = S3
                            Case Else
                                w5 = Giorno
                                mese = mese + 1
                                Select Case mese
                                    Case Is = mese1
                                        mese = mese + 1
                                End Select
                                Select Case mese
                                    Case Is = mese2
                                        mese = mese + 1
                                End Select
                                Select Case mese
                                    Case Is = mese3
                                        mese = mese + 1
                                End Select
                        End Select

                    End If
                    ' Each branch ends by jumping to Prox, so only one due-day pattern is applied;
                    ' these patterns assume the days are filled in order from Giorno to S3, and
                    ' any other combination leaves the day unchanged.
                    If Giorno <> 0 And S1 <> 0 And S2 <> 0 And S3 <> 0 Then GoTo Prox

                    ' Three due days: the same snapping applies, and a day past S2 rolls to Giorno
                    ' of the next month.
                    If Giorno <> 0 And S1 <> 0 And S2 <> 0 And S3 = 0 Then

                        Select Case w5
                            Case Is <= Giorno
                                w5 = Giorno
                            Case Giorno + 1 To S1
                                w5 = S1
                            Case S1 + 1 To S2
                                w5 = S2
                            Case Else
                                w5 = Giorno
                                mese = mese + 1
                                Select Case mese
                                    Case Is = mese1
                                        mese = mese + 1
                                End Select
                                Select Case mese
                                    Case Is = mese2
                                        mese = mese + 1
                                End Select
                                Select Case mese
                                    Case Is = mese3
                                        mese = mese + 1
                                End Select
                        End Select

                    End If
                    If Giorno <> 0 And S1 <> 0 And S2 <> 0 And S3 = 0 Then GoTo Prox

                    If Giorno <> 0 And S1 <> 0 And S2 = 0 And S3 = 0 Then
                        Select Case w5
                            Case Is <= Giorno
                                w5 = Giorno
                            Case Giorno + 1 To S1
                                w5 = S1
                            Case Else
                                w5 = Giorno
                                mese = mese + 1
                                Select Case mese
                                    Case Is = mese1
                                        mese = mese + 1
                                End Select
                                Select Case mese
                                    Case Is = mese2
                                        mese = mese + 1
                                End Select
                                Select Case mese
                                    Case Is = mese3
                                        mese = mese + 1
                                End Select
                        End Select

                    End If
                    If Giorno <> 0 And S1 <> 0 And S2 = 0 And S3 = 0 Then GoTo Prox

                    ' Single due day: here the excluded months are tested in one Select, so at
                    ' most one month is skipped, unlike the chained checks in the other branches.
                    If Giorno <> 0 And S1 = 0 And S2 = 0 And S3 = 0 Then
                        Select Case w5
                            Case Is <= Giorno
                                w5 = Giorno
                            Case Else
                                w5 = Giorno
                                mese = mese + 1
                                Select Case mese
                                    Case Is = mese1
                                        mese = mese + 1
                                    Case Is = mese2
                                        mese = mese + 1
                                    Case Is = mese3
                                        mese = mese + 1
                                End Select
                        End Select

                    End If

                    If Giorno <> 0 And S1 = 0 And S2 = 0 And S3 = 0 Then GoTo Prox

                End If


' Month skips may have pushed the month past 12, so it wraps into the next year again.
Prox:           Select Case mese
                    Case Is > 12
                        mese = mese - 12
                        anno = anno + 1
                End Select

                ' Days below 29 are used directly. Days 29 and 30 in February, and day 31 in any
                ' month, become the month's last day through DateSerial(anno, mese + 1, 0), where
                ' day 0 means the day before the first of the next month; for example, 31 April
                ' gives 30 April, and 30 February gives 28 or 29 February.
                Select Case w5
                    Case Is < 29
                        Tmp = DateSerial(anno, mese, w5)
                    Case Is = 29
                        If mese <> 2 Then

                        Else
                            Tmp = DateSerial(anno, mese + 1, 0)
                            GoTo Fine
                        End If

                        Tmp = DateSerial(anno, mese, w5)
Fine:
                    Case Is = 30
                        If mese <> 2 Then

                        Else
                            Tmp = DateSerial(anno, mese + 1, 0)
                            GoTo Fine1
                        End If

                        Tmp = DateSerial(anno, mese, w5)
Fine1:
                    Case Is = 31
                        Tmp = DateSerial(anno, mese + 1, 0)
                End Select

                On Error GoTo Errore
                If IsNt(Tmp) = True Then
                    Tmp = DateSerial(anno, mese, w5)
                End If

                ' Installment rows are keyed on debt and installment number: an existing row is
                ' edited, and otherwise a new one is added.
                rrcd1.Filter = "iddebito =  " & rrcd0.Fields("idDebito").Value & " and RataNr = " & Tout
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                Else
                    rrcd1.MoveFirst()
                End If

                rrcd1.Fields("DataPagamento").Value = DateSerial(Year(Tmp), Month(Tmp), Day(Tmp))
                rrcd1.Fields("DataPagamento").Value = Tmp

                ' The iddata field receives the debt's issue date.
                rrcd1.Fields("iddata").Value = rrcd0.Fields("DataEmissione").Value

                rrcd1.Fields("idDebito").Value = rrcd0.Fields("idDebito").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                rrcd1.Fields("IDPagamento").Value = IDPagamento
                rrcd1.Fields("NrRate").Value = r
                rrcd1.Fields("RataNr").Value = Tout

                ' The bank is reset to 0 every time the schedule is rewritten.
                rrcd1.Fields("IdBanca").Value = 0

                rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                ' Each installment gets the integer quotient of the debt amount. The last
                ' installment takes the amount minus the other installments, so the total matches
                ' the debt; for example, 1000 over 3 installments gives 333, 333 and 334.
                rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoDebito").Value \ r

                If Tout = r Then
                    rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoDebito").Value - ((rrcd0.Fields("ImportoDebito").Value \ r) * (r - 1))
                End If

                If IsNt(rrcd1.Fields("ImportoPagamento").Value) = False Then
                    rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagamento").Value
                End If

                ' The note is "Scadenza" followed by at most the first 40 characters of the debt
                ' description.
                rrcd1.Fields("Note").Value = "Scadenza " & Mid(rrcd0.Fields("descrizione").Value, 1, 40)

                ' Update commits the row, and Requery refreshes the set so the next installment's
                ' filter sees it.
                rrcd1.Update()
                rrcd1.Requery()


            Next S5

            ' Rows numbered above the current installment count belong to a schedule that once had
            ' more installments, so they are deleted one by one while moving through the filtered
            ' set.
            rrcd1.Filter = "iddebito = " & rrcd0.Fields("idDebito").Value & " and RataNr > " & r
            While rrcd1.EOF = False
                rrcd1.Delete()
                rrcd1.MoveNext()
            End While

            ' The lookup recordsets are refreshed before the next debt; rrcd4 is refreshed only if
            ' other code has left it open.
            rrcd2.Requery()
            rrcd3.Requery()
            If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd4.Requery()

            If Y = 1 Then
            Else
                Importo += Y
                If Importo > 10000 Then Importo = 10000
            End If

            rrcd0.MoveNext()

        End While

' On a normal exit, the payments recordset is closed, Close_rrcd handles the others, and then the
' connection is closed.
Press:
        rrcd3.Requery()

        rrcd1.Close()

        Close_rrcd()

        cn.Close()
        Exit Sub
        Resume Press
        Close_rrcd()

' On error, the exception is captured first, and any pending row edit is cancelled so a
' half-written installment is discarded before closing. Each recordset and the connection are
' closed only if still open, and the exception is then rethrown to the caller.
Errore:
        Dim exErrore As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        If rrcd2.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd2.Close()
        If rrcd3.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd3.Close()
        If cn.State <> ADODB.ObjectStateEnum.adStateClosed Then cn.Close()
        Throw exErrore

    End Sub


End Module
