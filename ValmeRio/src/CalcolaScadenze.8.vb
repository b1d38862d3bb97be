' Builds the installment schedule of a customer debt: for each installment still to create, it
' works out a due date from the payment terms and adds one row to the clientiincassi table. The
' payment term comes from CondizioniPagamento, falling back to the contact's default IDPagamento
' and then to term 4. Fixed due days and skipped months come from CondizioniPagamentoDecorrenza.
' The number of installments already covered comes from NumeroRibaEmesse minus
' NumeroRateClientiIncassate for the transaction. The shared recordsets rrcd1, rrcd3, rrcd4 and
' rrcd7, and the shared Giorno, mese and Controllo values, carry state between steps, and
' Close_rrcd ends the run.
Imports ADODB
Partial Module CalcolaScadenze

    ''' <summary>
    ''' Parameters are ByRef, so a fallback written to IDPagamento or idDebito is seen by the
    ''' caller. rcTemp must already sit on the invoice row, because NumeroFattura and possibly
    ''' idDebito are read from it for every installment.
    ''' </summary>
    Public Sub Calcola_ScadenzaClientiIva(ByRef idFornitore As Double, ByRef ImportoDebito As Decimal, ByRef idDebito As Double, ByRef DataEmissione As Date, ByRef IDPagamento As Double, ByRef TipoRegIva As String, ByRef rcTemp As ADODB.Recordset, Optional ByRef idtransazione As Double = 0)
        Dim GiorniScadenza As Short

        Dim NrRate As Short
        ' From here, failures while opening and positioning the lookup recordsets are ignored and
        ' execution continues.
        On Error Resume Next

        ' Nothing is written when IsNt flags the amount.
        If IsNt(ImportoDebito) Then Exit Sub

        Dim i, x, NumeroFatture As Short
        Dim sql As String
        sql = "CondizioniPagamentoDecorrenza"
        ' Cursor type 3 is a static cursor and lock type 3 is optimistic in ADO, so RecordCount is
        ' available after MoveLast.
        rrcd3.Open(sql, cn, 3, 3)
        sql = "select * from Contatti where idcontatto = " & idFornitore
        rrcd4.Open(sql, cn, 3, 3)
        rrcd4.MoveFirst()
        ' When the caller passes no payment term, the contact's default IDPagamento is used.
        If IsNt(IDPagamento) Then IDPagamento = rrcd4.Fields("IDPagamento").Value
        On Error Resume Next

        rrcd4.MoveLast()
        NumeroFatture = rrcd4.RecordCount
        rrcd4.MoveFirst()

        On Error Resume Next
        rrcd3.MoveLast()

        Dim rx As Short
        rx = rrcd3.RecordCount
        rrcd3.MoveFirst()

        ' An unknown payment term is replaced by term 4 and looked up again. The recordset is
        ' closed first because an open ADO recordset cannot be reopened.
        Do
            sql = "select * from CondizioniPagamento where idpagamento = " & IDPagamento
            rrcd7.Open(sql, cn, 3, 3)
            If rrcd7.EOF Then
                IDPagamento = 4
                rrcd7.Close()
            Else
                Exit Do
            End If

        Loop

        rrcd7.MoveFirst()

        Dim cc, rataS As Integer

        cc = 0
        rataS = 0
        ' rataS keeps the full installment count of the term, while NrRate becomes the count still
        ' to create.
        NrRate = rrcd7.Fields("NrRate").Value
        rataS = NrRate
        ' cc counts installments already covered. For example, with 3 installments, 1 bank receipt
        ' issued and 0 collected, cc = 1 and NrRate = 2.
        cc = cc + NumeroRibaEmesse(idtransazione)
        cc = cc - NumeroRateClientiIncassate(idtransazione)
        NrRate = NrRate - cc
        ' Flooring at 1 keeps the division of the amount by NrRate away from zero.
        If NrRate <= 0 Then NrRate = 1

        ' Without IDDecorrenza, the fixed days and skipped months are set to 0.
        If Not IsNt(rrcd7.Fields("IDDecorrenza").Value) Then
            ' The filter narrows rrcd3 to this term's start rule; the Requery at the end refreshes
            ' it.
            rrcd3.Filter = "iddecorrenza = " & rrcd7.Fields("IDDecorrenza").Value
            rrcd3.MoveFirst()

            Giorno = rrcd3.Fields("GiornoScadenza").Value
            Giorno1 = rrcd3.Fields("GiornoScadenza1").Value
            Giorno2 = rrcd3.Fields("GiornoScadenza2").Value
            Giorno3 = rrcd3.Fields("GiornoScadenza3").Value
            If Not IsNt(rrcd3.Fields("mese1").Value) Then
                mese1 = rrcd3.Fields("mese1").Value
            Else
                mese1 = 0
            End If

            If Not IsNt(rrcd3.Fields("mese2").Value) Then
                mese2 = rrcd3.Fields("mese2").Value
            Else
                mese2 = 0
            End If

            If Not IsNt(rrcd3.Fields("mese3").Value) Then
                mese3 = rrcd3.Fields("mese3").Value
            Else
                mese3 = 0
            End If

        Else
            Giorno = 0
            Giorno1 = 0
            Giorno2 = 0
            Giorno3 = 0
            mese1 = 0
            mese2 = 0
            mese3 = 0
        End If

        Dim DataEmissione1 As Date

        ' Rebuilding the date through DateSerial drops any time of day from the emission date.
        DataEmissione1 = DateSerial(Year(DataEmissione), Month(DataEmissione), Day(DataEmissione))

        ' The clamps ensure at least the last installment is produced. For example, rataS 3 with
        ' cc 5 gives cc 2, so the loop runs for i = 3 only.
        If rataS = 0 Then rataS = 1
        If cc + 1 > rataS Then cc = rataS - 1
        For i = cc + 1 To rataS

            ' While the due date is being computed, any error jumps to idError, which skips every
            ' remaining installment.
            On Error GoTo idError
            x = i

            ' Installment 13 reads Oltre12. Higher numbers match no case and reuse the previous
            ' GiorniScadenza.
            Select Case i
                Case 1
                    GiorniScadenza = rrcd7.Fields("Scadenza1").Value
                Case 2
                    GiorniScadenza = rrcd7.Fields("Scadenza2").Value
                Case 3
                    GiorniScadenza = rrcd7.Fields("Scadenza3").Value
                Case 4
                    GiorniScadenza = rrcd7.Fields("Scadenza4").Value
                Case 5
                    GiorniScadenza = rrcd7.Fields("Scadenza5").Value
                Case 6
                    GiorniScadenza = rrcd7.Fields("Scadenza6").Value
                Case 7
                    GiorniScadenza = rrcd7.Fields("Scadenza7").Value
                Case 8
                    GiorniScadenza = rrcd7.Fields("Scadenza8").Value
                Case 9
                    GiorniScadenza = rrcd7.Fields("Scadenza9").Value
                Case 10
                    GiorniScadenza = rrcd7.Fields("Scadenza10").Value
                Case 11
                    GiorniScadenza = rrcd7.Fields("Scadenza11").Value
                Case 12
                    GiorniScadenza = rrcd7.Fields("Scadenza12").Value
                Case 13
                    GiorniScadenza = rrcd7.Fields("Oltre12").Value
            End Select

            Dim anni1 As Short

            ' Days are turned into whole months on a 360-day year, and Giorni1 keeps the
            ' remainder. For example, 60 days gives 2 months and 0 days; 45 days gives 1.5, which
            ' rounds to 2, so Giorni1 is -15.
            If Not GiorniScadenza = 0 Then anni1 = CDbl((12 * GiorniScadenza / 360))

            Dim Giorni1 As Short = CShort(GiorniScadenza - (anni1 * 30))
            Dim Giorno_Scadenza, Mese_Scadenza As Short
            Dim dsr As Short
            Dim DataScad As Date
            Dim AnnoScadenza As Short

            dsr = CShort(Day(DataEmissione1))
            Giorno_Scadenza = dsr
            Mese_Scadenza = CShort(Month(DataEmissione1))
            AnnoScadenza = CShort(Year(DataEmissione1))

            ' For example, an emission on 15 November with 60 days gives day 15 and month 13. The
            ' wrap below turns this into 15 January of the next year.
            Giorno_Scadenza = CShort(Giorno_Scadenza + Giorni1)
            Mese_Scadenza = CShort(Mese_Scadenza + anni1)

            ' Only one wrap of 31 days and one of 12 months is applied.
            Select Case Giorno_Scadenza
                Case Is > 31
                    Giorno_Scadenza = CShort(Giorno_Scadenza - 31)
                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
            End Select

            Select Case Mese_Scadenza
                Case Is > 12
                    Mese_Scadenza = CShort(Mese_Scadenza - 12)
                    AnnoScadenza = CShort(AnnoScadenza + 1)
            End Select

            ' With no fixed days at all, the computed day is kept unchanged.
            If Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
            Else

                If Not Giorno = 0 And Not Giorno1 = 0 And Not Giorno2 = 0 And Not Giorno3 = 0 Then


                    ' The day moves forward to the first fixed day that is not earlier than it.
                    ' Past the last fixed day, it moves to the first fixed day of the next month.
                    ' For example, with 10/20/25/30, day 22 becomes 25 and day 31 becomes 10 of
                    ' the next month.
                    Select Case Giorno_Scadenza
                        Case Is <= Giorno
                            Giorno_Scadenza = CShort(Giorno)
                        Case Giorno + 1 To Giorno1
                            Giorno_Scadenza = CShort(Giorno1)
                        Case Giorno1 + 1 To Giorno2
                            Giorno_Scadenza = CShort(Giorno2)
                        Case Giorno2 + 1 To Giorno3
                            Giorno_Scadenza = CShort(Giorno3)
                        Case Else
                            Giorno_Scadenza = CShort(Giorno)
                            Mese_Scadenza = CShort(Mese_Scadenza + 1)
                            ' When the new month is one of the skipped months mese1, mese2 or
                            ' mese3, it moves one month further and the day is set to 10. Each
                            ' check runs in sequence, so consecutive skipped months can chain.
                            Select Case Mese_Scadenza
                                Case mese1
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select
                            Select Case Mese_Scadenza
                                Case mese2
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                            Select Case Mese_Scadenza
                                Case mese3
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                    End Select

                End If

                ' The four-day case was handled above and leaves this chain empty. Combinations
                ' other than those listed, such as Giorno = 0 with Giorno1 set, receive no
                ' snapping.
                If Not Giorno = 0 And Not Giorno1 = 0 And Not Giorno2 = 0 And Not Giorno3 = 0 Then


                ElseIf Not Giorno = 0 And Not Giorno1 = 0 And Not Giorno2 = 0 And Giorno3 = 0 Then

                    Select Case Giorno_Scadenza
                        Case Is <= Giorno
                            Giorno_Scadenza = CShort(Giorno)
                        Case Giorno + 1 To Giorno1
                            Giorno_Scadenza = CShort(Giorno1)
                        Case Giorno1 + 1 To Giorno2
                            Giorno_Scadenza = CShort(Giorno2)
                        Case Else
                            Giorno_Scadenza = CShort(Giorno)
                            Mese_Scadenza = CShort(Mese_Scadenza + 1)
                            Select Case Mese_Scadenza
                                Case mese1
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select
                            Select Case Mese_Scadenza
                                Case mese2
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                            Select Case Mese_Scadenza
                                Case mese3
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                    End Select

                    GoTo Crea_data

                ElseIf Not Giorno = 0 And Not Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then

                    ' Same snapping with two fixed days. For example, with 10 and 20, day 15
                    ' becomes 20, and day 25 becomes 10 of the next month.
                    Select Case Giorno_Scadenza
                        Case Is <= Giorno
                            Giorno_Scadenza = CShort(Giorno)
                        Case Giorno + 1 To Giorno1
                            Giorno_Scadenza = CShort(Giorno1)
                        Case Else
                            Giorno_Scadenza = CShort(Giorno)
                            Mese_Scadenza = CShort(Mese_Scadenza + 1)

                            Select Case Mese_Scadenza
                                Case mese1
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select
                            Select Case Mese_Scadenza
                                Case mese2
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                            Select Case Mese_Scadenza
                                Case mese3
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                    End Select
                    GoTo Crea_data
                ElseIf Not Giorno = 0 And Not Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
                    GoTo Crea_data
                ElseIf Not Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then

                    ' With a single fixed day, this Select applies at most one move, for the first
                    ' of mese1 or mese2 that matches.
                    Select Case Giorno_Scadenza

                        Case Is <= Giorno
                            Giorno_Scadenza = CShort(Giorno)
                        Case Else
                            Giorno_Scadenza = CShort(Giorno)
                            Mese_Scadenza = CShort(Mese_Scadenza + 1)
                            Select Case Mese_Scadenza
                                Case mese1
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                                Case mese2
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                                Case mese2
                                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                                    Giorno_Scadenza = 10
                            End Select

                    End Select
                    GoTo Crea_data
                ElseIf Not Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
                    GoTo Crea_data
                End If
' All fixed-day branches converge here before the general skipped-month check.
Crea_data:
            End If
            ' This check runs even without fixed days, so a due date in a skipped month moves to
            ' the 10th of the following month. Only the first matching mese value applies here.
            Select Case Mese_Scadenza
                Case mese1
                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                    Giorno_Scadenza = 10
                Case mese2
                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                    Giorno_Scadenza = 10
                Case mese3
                    Mese_Scadenza = CShort(Mese_Scadenza + 1)
                    Giorno_Scadenza = 10
            End Select

            ' A move past December needs another year wrap before building the date.
            Select Case Mese_Scadenza
                Case Is > 12
                    Mese_Scadenza = CShort(Mese_Scadenza - 12)
                    AnnoScadenza = CShort(AnnoScadenza + 1)
            End Select

            DataScad = DateSerial(AnnoScadenza, Mese_Scadenza, Giorno_Scadenza)

            On Error Resume Next
            ' Day numbers that may not exist in the target month are clamped through DateSerial
            ' with day 0, which yields the last day of the previous month. For example, 29
            ' February 2023 becomes 28 February.
            Select Case Giorno_Scadenza
                Case Is < 29
                    DataScad = DateSerial(AnnoScadenza, Mese_Scadenza, Giorno_Scadenza)
                Case 29
                    Select Case Mese_Scadenza
                        Case 2
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                            GoTo zz1
                        Case Else
                            DataScad = DateSerial(AnnoScadenza, Mese_Scadenza, Giorno_Scadenza)
                    End Select
zz1:
                ' Day 30 in the listed months becomes the month's last day: 30 January gives 31
                ' January, and 30 February gives 28 or 29 February. April, June, September and
                ' November keep day 30.
                Case 30
                    Select Case Mese_Scadenza
                        Case 1
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 2
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 3
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 5
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 7
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 8
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 10
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case 12
                            DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
                        Case Else
                            DataScad = DateSerial(AnnoScadenza, Mese_Scadenza, Giorno_Scadenza)
                    End Select
                Case 31
                    DataScad = DateSerial(AnnoScadenza, CShort(Mese_Scadenza + 1), 0)
            End Select
            On Error Resume Next
            ' If IsNt flags the result, the date is rebuilt straight from the computed parts.
            If IsNt(DataScad) Then
                DataScad = DateSerial(AnnoScadenza, Mese_Scadenza, Giorno_Scadenza)
            End If

            NomeTabella = "clientiincassi"

            ' Without a debt id from the caller, it is taken from the current rcTemp row.
            If IsNt(idDebito) Then idDebito = rcTemp.Fields("idDebito").Value

            ' The filtered query opens an updatable recordset that is used only to append the new
            ' installment row.
            sqlS = "select * from " & NomeTabella
            sqlS = sqlS & " where iddebito =  " & idDebito & " and RataNr = " & i

            ' From here, errors go to a handler that resumes at the next statement, so one failing
            ' field assignment does not stop the row from being saved.
            On Error GoTo Errore_Calcola_ScadenzaClientiIva
            rrcd1.Open(sqlS, cn, 3, 3)

            rrcd1.AddNew()

            rrcd1.Fields("DataPagamento").Value = DateSerial(Year(DataScad), Month(DataScad), Day(DataScad))

            ' iddata keeps the original emission date, time included, while DataPagamento holds
            ' the due date only.
            rrcd1.Fields("iddata").Value = DataEmissione

            rrcd1.Fields("idDebito").Value = idDebito

            rrcd1.Fields("idFornitore").Value = idFornitore

            rrcd1.Fields("NrRate").Value = NrRate

            rrcd1.Fields("RataNr").Value = i

            rrcd1.Fields("Note").Value = "Scadenza " & rcTemp.Fields("NumeroFattura").Value

            rrcd1.Fields("IDPagamento").Value = IDPagamento

            If Riba(IDPagamento) Then rrcd1.Fields("Riba").Value = 1

            ' Only these register types, including "VR" with a trailing space, split the amount by
            ' NrRate.
            If TipoRegIva = "V" Or TipoRegIva = "VR " Or TipoRegIva = "VR" Or TipoRegIva = "RV" Then

                ' The amount is rounded to a whole number before dividing, and the last
                ' installment absorbs the remainder. For example, 1000.40 in 3 installments gives
                ' 333.33… each, and the third is 1000.40 - 666.67 = 333.73.
                rrcd1.Fields("ImportoPagamento").Value = CLng(ImportoDebito) / NrRate
                If i = rataS Then
                    rrcd1.Fields("ImportoPagamento").Value = ImportoDebito - (((CLng(ImportoDebito) / (rataS - cc)) * (rataS - cc - 1)))
                End If
                ' This test always holds, because NomeTabella is set to clientiincassi just above.
                If LCase(NomeTabella) = "clientiincassi" Then
                    If Riba(IDPagamento) Then
                        rrcd1.Fields("Riba").Value = True
                        ControllaRibaDef(rrcd1)
                        ' When Controllo is False after ControllaRibaDef, the bank-receipt
                        ' installment is recorded as already paid for its full amount on its due
                        ' date.
                        If Controllo = False Then
                            rrcd1.Fields("ImportoPagato").Value = rrcd1.Fields("ImportoPagamento").Value
                            rrcd1.Fields("DataPagato").Value = rrcd1.Fields("DataPagamento").Value
                        End If
                    End If
                End If
            Else

                ' Other register types divide by the full count rataS, even when some installments
                ' were skipped through cc.
                rrcd1.Fields("ImportoPagamento").Value = CLng(ImportoDebito) / rataS
                If i = rataS Then
                    rrcd1.Fields("ImportoPagamento").Value = ImportoDebito - ((CLng(ImportoDebito) / rataS) * (rataS - cc - 1))
                End If

            End If
            ' Stringa takes the row id before Update commits the new record.
            Stringa = rrcd1.Fields("id").Value
            rrcd1.Update()
            rrcd1.Close()

        Next i

        ' The lookup recordsets are refreshed only on normal completion. Both this path and the
        ' idError jump then pass through Close_rrcd.
        rrcd7.Requery()
        rrcd3.Requery()
        rrcd4.Requery()
idError:
        Close_rrcd()
        Exit Sub
' This handler resumes at the statement after the failing one, so execution continues with the
' rest of the installment.
Errore_Calcola_ScadenzaClientiIva:
        Resume Next
        Close_rrcd()
    End Sub

End Module
