' Builds an installment schedule for a debt from a payment condition id and an issue date. The
' results go into the shared DataPagamento and ImportoPagamento arrays, indexed 1 to NumeroRate,
' with one due date and one amount per installment. The CondizioniPagamento row gives the
' installment count and each installment's day offset. Its linked CondizioniPagamentoDecorrenza
' row gives up to four preferred days of the month and up to three months to skip. Each offset is
' split into 30-day months plus leftover days, added to the issue date, moved past skipped months,
' snapped to a preferred day and clamped to a real month end, using the shared recordsets rrcd7
' and rrcd3 on connection cn.
Partial Module CalcolaScadenze


    ''' <summary>
    ''' IDPagamento is ByRef, so when IsNt flags it or its condition row is missing, the caller's
    ''' variable is left set to 1.
    ''' </summary>
    Public Sub Calcola_Data_scadenza(ByRef ImportoDebito As Decimal, ByRef DataEmissione As Date, ByRef IDPagamento As Double)
        Dim GiorniBimestre As Short
        Dim DataS As Date
        Dim Appmesi, i, r As Short
        ' Until the installment loop, errors are ignored and execution continues with the next
        ' statement, so a failed open or a missing decorrenza row does not stop the routine.
        On Error Resume Next

        If IsNt(IDPagamento) Then
            IDPagamento = 1
        End If

        ' At most two lookups run: the requested condition, then condition 1 as a fallback. If
        ' condition 1 is missing too, the routine leaves through ESCI without resizing the arrays
        ' or changing NumeroRate.
        While True
            Dim CmCPa As String
            CmCPa = "select * from CondizioniPagamento where idpagamento = " & IDPagamento

            rrcd7.Open(CmCPa, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd7.EOF Then
                ' The recordset is closed before the loop reopens it with the fallback id.
                rrcd7.Close()
                If IDPagamento = 1 Then GoTo ESCI
                IDPagamento = 1
            Else
                Exit While
            End If
        End While
        rrcd7.MoveFirst()

        ' A null decorrenza id is overwritten with 1 in the open condition row, so the query below
        ' always gets a number and the later not-null test passes.
        If IsNt(rrcd7.Fields("IDDecorrenza").Value) Then rrcd7.Fields("IDDecorrenza").Value = 1

        Dim cmp4 As String
        cmp4 = "select * from CondizioniPagamentoDecorrenza where iddecorrenza = " & rrcd7.Fields("IDDecorrenza").Value
        rrcd3.Open(cmp4, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd3.MoveFirst()

        Dim NumeroRate1 As Short


        NumeroRate1 = CType(rrcd7.Fields("NrRate").Value, Short)

        ' An NrRate below 1 is treated as a single installment, so the amount split never divides
        ' by zero.
        If Not NumeroRate1 > 0 Then
            NumeroRate1 = 1
        End If


        ' NumeroRate is the shared count that goes with the arrays. These are sized so that slots
        ' 1 to NumeroRate1 are filled and slot 0 stays unused.
        NumeroRate = NumeroRate1

        ReDim DataPagamento(NumeroRate1)
        ReDim ImportoPagamento(NumeroRate1)

        If Not IsNt(rrcd7.Fields("IDDecorrenza").Value) Then

            ' Giorno to Giorno3 are day-of-month thresholds used in ascending order. A null
            ' becomes 0, which means that threshold is not set.
            Giorno = If(IsNt(rrcd3.Fields("GiornoScadenza").Value), 0, CType(rrcd3.Fields("GiornoScadenza").Value, Double))

            Giorno1 = If(IsNt(rrcd3.Fields("GiornoScadenza1").Value), 0, CType(rrcd3.Fields("GiornoScadenza1").Value, Double))

            Giorno2 = If(IsNt(rrcd3.Fields("GiornoScadenza2").Value), 0, CType(rrcd3.Fields("GiornoScadenza2").Value, Double))

            Giorno3 = If(IsNt(rrcd3.Fields("GiornoScadenza3").Value), 0, CType(rrcd3.Fields("GiornoScadenza3").Value, Double))


            ' mese1 to mese3 are month numbers in which no installment may fall; 0 stands for no
            ' month.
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
        End If

        Dim Appg, appgg, Appmm, Appaa As Short

        ' DateSerial rebuilds the issue date without its time part, so every offset counts from
        ' the issue day itself.
        Dim DataInizio As Date = DateSerial(Year(DataEmissione), Month(DataEmissione), DateAndTime.Day(DataEmissione))


        For r = 1 To NumeroRate1
            ' Inside the loop any error jumps to SALE and ends the schedule, leaving later
            ' installments at their default values. The handler is set back to Resume Next near
            ' the end of each pass and re-armed here on the next one.
            On Error GoTo SALE
            i = r

            ' Installments 1 to 12 read their own ScadenzaN column, and installment 13 reads
            ' Oltre12. Beyond 13 no case matches, so the previous installment's offset is reused.
            Select Case i
                Case 1
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza1").Value, Short)
                Case 2
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza2").Value, Short)
                Case 3
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza3").Value, Short)
                Case 4
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza4").Value, Short)
                Case 5
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza5").Value, Short)
                Case 6
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza6").Value, Short)
                Case 7
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza7").Value, Short)
                Case 8
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza8").Value, Short)
                Case 9
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza9").Value, Short)
                Case 10
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza10").Value, Short)
                Case 11
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza11").Value, Short)
                Case 12
                    GiorniBimestre = CType(rrcd7.Fields("Scadenza12").Value, Short)
                Case 13
                    GiorniBimestre = CType(rrcd7.Fields("Oltre12").Value, Short)
            End Select

            ' 12*d\360 equals d\30, so 45 days gives 1 month and 15 days, and 60 days gives 2
            ' months and 0 days.
            If GiorniBimestre <> 0 Then
                Appmesi = 12 * GiorniBimestre \ 360
            End If
            appgg = GiorniBimestre - (Appmesi * 30)

            Appaa = Year(DataInizio)
            Appmm = Month(DataInizio)
            Appg = DateAndTime.Day(DataInizio)

            ' Months and days are added to the issue date's parts by hand rather than with date
            ' arithmetic.
            Appg = Appg + appgg
            Appmm = Appmm + Appmesi


            ' A day above 31 is carried once into the next month whatever that month's length,
            ' then the month wraps once into the next year. Example: 20 January plus 45 days gives
            ' day 35 of month 2, which becomes 4 March.
            Select Case Appg
                Case Is > 31
                    Appg = Appg - 31
                    Appmm = Appmm + 1
            End Select
            Select Case Appmm
                Case Is > 12
                    Appmm = Appmm - 12
                    Appaa = Appaa + 1
            End Select

            ' An excluded month pushes the date to the 10th of the following month. The three
            ' checks run in sequence, so with mese1=8 and mese2=9 August becomes 10 October.
            ' December can become 13 here, which is wrapped further down.
            Select Case Appmm
                Case mese1
                    Appmm = Appmm + 1
                    Appg = 10
            End Select
            Select Case Appmm
                Case mese2
                    Appmm = Appmm + 1
                    Appg = 10
            End Select
            Select Case Appmm
                Case mese3
                    Appmm = Appmm + 1
                    Appg = 10
            End Select

            ' The branch depends on how many thresholds are set, filled from Giorno upward. With
            ' none set the computed day is kept, and any other pattern, such as Giorno unset but
            ' Giorno1 set, also keeps it.
            If Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then

                'prima condizione
            ElseIf Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 <> 0 Then
                'seconda condizione
                '-----------------------------------------------------------------------------
                Select Case Appg
                    ' The day is raised to the first threshold at or above it. A day past the last
                    ' threshold moves to the first threshold of the next month, skipping excluded
                    ' months again but without resetting the day to 10. Example with 5, 15, 25 and
                    ' 30: day 12 becomes 15, and day 31 becomes the 5th of the next month.
                    Case Is <= Giorno
                        Appg = Giorno
                    Case Giorno + 1 To Giorno1
                        Appg = Giorno1

                    Case Giorno1 + 1 To Giorno2
                        Appg = Giorno2
                    Case Giorno2 + 1 To Giorno3
                        Appg = Giorno3
                    Case Else
                        Appg = Giorno
                        Appmm = Appmm + 1
                        If Appmm > 12 Then Appmm = Appmm - 12 : Appaa = Appaa + 1
                        Select Case Appmm
                            Case mese1
                                Appmm = Appmm + 1
                        End Select
                        Select Case Appmm
                            Case mese2
                                Appmm = Appmm + 1
                        End Select
                        Select Case Appmm
                            Case mese3
                                Appmm = Appmm + 1
                        End Select
                End Select

                '------------------------------------------------------------------------------
            ElseIf Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 = 0 Then
                'terza condizione
                '-------------------------------------------------------------------------------

                Select Case Appg
                    ' Same rule with three thresholds: Giorno, Giorno1 and Giorno2.
                    Case Is <= Giorno
                        Appg = Giorno
                    Case Giorno + 1 To Giorno1
                        Appg = Giorno1
                    Case Giorno1 + 1 To Giorno2
                        Appg = Giorno2
                    Case Else
                        Appg = Giorno
                        Appmm = Appmm + 1
                        If Appmm > 12 Then Appmm = Appmm - 12 : Appaa = Appaa + 1
                        Select Case Appmm
                            Case mese1
                                Appmm = Appmm + 1
                        End Select
                        Select Case Appmm
                            Case mese2
                                Appmm = Appmm + 1
                        End Select
                        Select Case Appmm
                            Case mese3
                                Appmm = Appmm + 1
                        End Select
                End Select


                '------------------------------------------------------------------------------
            ElseIf Giorno <> 0 And Giorno1 <> 0 And Giorno2 = 0 And Giorno3 = 0 Then
                'quarta condizione
                '-------------------------------------------------------------------------------


                Select Case Appg
                    ' Same rule with two thresholds. With Giorno=10 and Giorno1=20, day 15 becomes
                    ' 20 and day 25 becomes the 10th of the next month.
                    Case Is <= Giorno
                        Appg = Giorno
                    Case Giorno + 1 To Giorno1
                        Appg = Giorno1
                    Case Else
                        Appg = Giorno
                        Appmm = Appmm + 1
                        If Appmm > 12 Then Appmm = Appmm - 12 : Appaa = Appaa + 1
                        Select Case Appmm
                            Case mese1
                                Appmm = Appmm + 1
                        End Select
                        Select Case Appmm
                            Case mese2
                                Appmm = Appmm + 1
                        End Select
                        Select Case Appmm
                            Case mese3
                                Appmm = Appmm + 1
                        End Select

                End Select

                '-----------------------------------------------------------------------------------------------------

            ElseIf Giorno <> 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
                'quinta condizione
                '-------------------------------------------------------------------- -------------
                Select Case Appg
                    ' With a single threshold every later day rolls to that day of the next month.
                    Case Is <= Giorno
                        Appg = Giorno
                    Case Else
                        Appg = Giorno
                        Appmm = Appmm + 1
                        If Appmm > 12 Then Appmm = Appmm - 12 : Appaa = Appaa + 1
                        ' Here the three excluded months are tested in one Select, so at most one
                        ' month is skipped, unlike the chained checks in the other branches.
                        Select Case Appmm
                            Case mese1
                                Appmm = Appmm + 1
                            Case mese2
                                Appmm = Appmm + 1
                            Case mese3
                                Appmm = Appmm + 1

                        End Select
                End Select

                '----------------------------------------------------------------------------------------------------
            End If

            ' The skip and next-month steps can push the month past 12; one subtraction of 12
            ' brings it back.
            Select Case Appmm

                Case Is > 12

                    Appmm = Appmm - 12

                    Appaa = Appaa + 1

            End Select


            ' DateSerial with day 0 of the next month gives the last day of the current month. Day
            ' 29 in February becomes 28 or 29 by leap year. Day 30 in February or a 31-day month
            ' becomes the month's last day, so 30 January gives 31 January. Day 31 always becomes
            ' the last day, so 31 April gives 30 April.
            Select Case Appg
                Case Is < 29
                    DataS = DateSerial(Appaa, Appmm, Appg)
                Case Is = 29
                    If Appmm = 2 Then
                        DataS = DateSerial(Appaa, Appmm + 1, 0)
                    Else
                        DataS = DateSerial(Appaa, Appmm, Appg)
                    End If
                Case Is = 30
                    Select Case Appmm
                        Case 1
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 2
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 3
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 5
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 7
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 8
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 10
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 12
                            DataS = DateSerial(Appaa, Appmm + 1, 0)

                        Case Else
                            DataS = DateSerial(Appaa, Appmm, Appg)
                    End Select
                Case Is = 31
                    Select Case Appmm
                        Case 4
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 6
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 9
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case 11
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                        Case Else
                            DataS = DateSerial(Appaa, Appmm + 1, 0)
                    End Select

            End Select

            On Error Resume Next
            ' If IsNt flags the computed date, the raw parts are passed to DateSerial directly.
            If IsNt(DataS) Then
                DataS = DateSerial(Appaa, Appmm, Appg)
            End If


            ' Only the date part is stored.
            DataPagamento(i) = DateSerial(Year(DataS), Month(DataS), DateAndTime.Day(DataS))


            ' The \ operator is integer division, so each installment gets the whole-number share
            ' and the last one takes the remainder, keeping the total equal to ImportoDebito. For
            ' example, 100 over 3 installments gives 33, 33 and 34.
            ImportoPagamento(i) = ImportoDebito \ NumeroRate1

            If i = NumeroRate1 Then
                ImportoPagamento(i) = ImportoDebito - ((ImportoDebito \ NumeroRate1) * (NumeroRate1 - 1))
            End If
        Next

SALE:

ESCI:
        ' Normal completion, a loop error through SALE and a missing condition through ESCI all
        ' reach Close_rrcd here before the routine exits.
        Close_rrcd()
        Exit Sub
        Resume ESCI
        Close_rrcd()
    End Sub
End Module
