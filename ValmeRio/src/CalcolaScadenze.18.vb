' Recomputes the due dates and amounts of a supplier debt's unpaid instalments and writes them
' into the payment table. RiCalcola_scadenza resolves the payment terms and loads their day
' thresholds and excluded months into module-level variables. For each remaining instalment it
' then offsets the issue date by that instalment's day count, snaps the day to a threshold, moves
' out of excluded months and inserts or updates the row for that debt and instalment number. rrcd0
' is read but never opened or moved here, so the caller must leave it on the row whose count,
' transaction, project and amount fields get copied.
Imports System.Math

Partial Module CalcolaScadenze

    ''' <summary>
    ''' All arguments are ByRef, so the caller sees IDPagamento when it is filled in from Contatti
    ''' and ImportoDebito when it is replaced by ImportiRateFattura.
    ''' </summary>
    Public Sub RiCalcola_scadenza(ByRef idFornitore As Object, ByRef ImportoDebito As Object, ByRef idDebito As Object, ByRef DataEmissione As Object, ByRef IDPagamento As Object)
        ' Until the loop, any failing statement is skipped and execution continues with whatever
        ' values the variables already hold.
        On Error Resume Next
        If IsNothing.IsNt(ImportoDebito) Then
            Exit Sub
        End If
        Dim i As Short, Nr As Short, x As Short, y As Short, m As Short
        Dim sql As String, sql1 As String, S As String
        Dim giorni As Short
        Dim ImportoRate As Decimal

        ' The running remainder starts from the amount passed in, before ImportoDebito is
        ' overwritten below.
        ImportoRate = ImportoDebito
        Dim DataPagamento As Date
        Dim rstTemp As New ADODB.Recordset
        ' With no terms id given, the supplier's default terms from its contact row are used.
        If IsNothing.IsNt(IDPagamento) Then
            'recupera pagamento da Contatti
            S = "select * from Contatti where idcontatto = " & idFornitore
            rstTemp.Open(S, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            IDPagamento = rstTemp.Fields("IDPagamento").Value
            rstTemp.Close()
        End If

        sql1 = "select * from CondizioniPagamento where idpagamento = " & IDPagamento
        rrcd7.Open(sql1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When the terms id matches nothing, the first terms row by idpagamento is used instead.
        If rrcd7.EOF Then
            rrcd7.Close()
            sql1 = "select * from CondizioniPagamento order by idpagamento"
            rrcd7.Open(sql1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else

        End If
        Dim NrRate As Integer
        Dim RataNrAuxiliar As Integer = 0

        NrRate = 0
        'Imposta nr delle rate
        Nr = rrcd7.Fields("NrRate").Value
        NrRate = Nr
        ' NrRate keeps the NrRate from the terms; RataNrAuxiliar holds the count of instalments
        ' already paid.
        RataNrAuxiliar = NumeroRateFornitoriPagate(idDebito)
        Nr = NrRate
        NrRate = Nr
        ' Only Nr is clamped here; NrRate was already copied and can still be 0 until the check
        ' after the date is set.
        If Nr <= 0 Then
            Nr = 1
        End If
        ImportoDebito = ImportiRateFattura(idDebito)
        'imposta la  decorrenza
        If Not IsNothing.IsNt(rrcd7.Fields("IDDecorrenza").Value) Then
            sql = "select * from CondizioniPagamentoDecorrenza where iddecorrenza = " & rrcd7.Fields("IDDecorrenza").Value
            rstTemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rstTemp.EOF Then
                Giorno = rstTemp.Fields("GiornoScadenza").Value
                Giorno1 = rstTemp.Fields("GiornoScadenza1").Value
                Giorno2 = rstTemp.Fields("GiornoScadenza2").Value
                Giorno3 = rstTemp.Fields("GiornoScadenza3").Value
                If Not IsNothing.IsNt(rstTemp.Fields("mese1").Value) Then
                    mese1 = rstTemp.Fields("mese1").Value
                Else
                    mese1 = 0
                End If
                If Not IsNothing.IsNt(rstTemp.Fields("mese2").Value) Then
                    mese2 = rstTemp.Fields("mese2").Value
                Else
                    mese2 = 0
                End If
                If Not IsNothing.IsNt(rstTemp.Fields("mese3").Value) Then
                    mese3 = rstTemp.Fields("mese3").Value
                Else
                    mese3 = 0
                End If
            Else
                mese1 = 0
                mese2 = 0
                mese3 = 0
                Giorno = 0
                Giorno1 = 0
                Giorno2 = 0
                Giorno3 = 0
            End If
            rstTemp.Close()
        Else
            mese1 = 0
            mese2 = 0
            mese3 = 0
            Giorno = 0
            Giorno1 = 0
            Giorno2 = 0
            Giorno3 = 0
        End If
        ' Keeps only the date part of the issue date as the base for every instalment.
        DataPagamento = DateSerial(Year(DataEmissione), Month(DataEmissione), Day(DataEmissione))
        If NrRate = 0 Then NrRate = 1
        ' When all instalments count as paid, the start is clamped so the loop still rewrites the
        ' last one: 3 of 3 paid gives a single pass with m = 3.
        If (RataNrAuxiliar + 1) > NrRate Then
            RataNrAuxiliar = NrRate - 1
        End If
        For m = RataNrAuxiliar + 1 To NrRate
            ' Inside the loop, an error jumps to finecd, which stops all further instalments.
            On Error GoTo finecd
            ' For example, with 0 paid m = 1 and RataNr 1, while with 2 paid of 3 m = 3 and RataNr 3.
            i = m
            ' Instalments 1 to 12 read their own day-count column and 13 reads Oltre12. A higher m
            ' matches no case and reuses the previous x.
            Select Case m
                Case 1
                    x = rrcd7.Fields("Scadenza1").Value
                Case 2
                    x = rrcd7.Fields("Scadenza2").Value
                Case 3
                    x = rrcd7.Fields("Scadenza3").Value
                Case 4
                    x = rrcd7.Fields("Scadenza4").Value
                Case 5
                    x = rrcd7.Fields("Scadenza5").Value
                Case 6
                    x = rrcd7.Fields("Scadenza6").Value
                Case 7
                    x = rrcd7.Fields("Scadenza7").Value
                Case 8
                    x = rrcd7.Fields("Scadenza8").Value
                Case 9
                    x = rrcd7.Fields("Scadenza9").Value
                Case 10
                    x = rrcd7.Fields("Scadenza10").Value
                Case 11
                    x = rrcd7.Fields("Scadenza11").Value
                Case 12
                    x = rrcd7.Fields("Scadenza12").Value
                Case 13
                    x = rrcd7.Fields("Oltre12").Value
            End Select
            If x <> 0 Then
                ' Integer division turns the day count into whole months: 45 days gives 540 \ 360
                ' = 1 month. When x is 0, y keeps its value from the previous pass.
                y = x * 12 \ 360
            End If
            Dim DataPagamentoAUX As Date
            Dim dpAux As Short, mpAux As Short
            Dim apAux As Short
            ' The days left over after whole 30-day months, so 45 days gives 15 days. From day 20
            ' of January in a non-leap year, that is day 35 of month 2, which becomes day 7 of
            ' March.
            giorni = x - (y * 30)
            dpAux = Day(DataPagamento)
            mpAux = Month(DataPagamento)
            apAux = Year(DataPagamento)
            dpAux = dpAux + giorni
            mpAux = mpAux + y
            ' A day past the month's last day rolls into the next month by subtracting the month's
            ' length, e.g. day 20 plus 15 in a 31-day month gives day 4 of the next month.
            Select Case dpAux
                ' mpAux may already be 13 here. DateSerial rolls that into January of the next
                ' year, so the length used is still correct.
                Case Is > Day(DateSerial(apAux, mpAux + 1, 0))
                    dpAux = dpAux - Day(DateSerial(apAux, mpAux + 1, 0))
                    mpAux = mpAux + 1
            End Select
            ' Only one year rollover is applied, which is enough because mpAux is at most 12 plus
            ' y plus 1.
            Select Case mpAux
                Case Is > 12
                    mpAux = mpAux - 12
                    apAux = apAux + 1
            End Select
            ' The four blocks below are picked by how many thresholds are set, in order Giorno,
            ' Giorno1, Giorno2, Giorno3. A combination such as Giorno 0 with Giorno1 set matches
            ' none of them and leaves the day as computed.
            If Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then

            Else
                ' The day moves up to the first threshold not below it. A day past the last
                ' threshold becomes Giorno of the next month. Each excluded month hit in turn then
                ' pushes to day 10 of the following month.
                If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 <> 0 Then
                    Select Case dpAux
                        Case Is <= Giorno
                            dpAux = Giorno
                        Case Giorno + 1 To Giorno1
                            dpAux = Giorno1
                        Case Giorno1 + 1 To Giorno2
                            dpAux = Giorno2
                        Case Giorno2 + 1 To Giorno3
                            dpAux = Giorno3
                        Case Else
                            dpAux = Giorno
                            mpAux = mpAux + 1
                            Select Case mpAux
                                Case mese1
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select
                            Select Case mpAux
                                Case mese2
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select
                            Select Case mpAux
                                Case mese3
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select

                    End Select
                End If
                ' With thresholds 10, 20 and 30, day 15 becomes 20, day 25 becomes 30 and day 31
                ' becomes 10 of the next month.
                If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 = 0 Then
                    Select Case dpAux
                        Case Is <= Giorno
                            dpAux = Giorno
                        Case Giorno + 1 To Giorno1
                            dpAux = Giorno1
                        Case Giorno1 + 1 To Giorno2
                            dpAux = Giorno2
                        Case Else
                            dpAux = Giorno
                            mpAux = mpAux + 1
                            Select Case mpAux
                                Case mese1
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select
                            Select Case mpAux
                                Case mese2
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select
                            Select Case mpAux
                                Case mese3
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select

                    End Select
                End If
                ' Same snapping with two thresholds: with 15 and 30, day 16 becomes 30.
                If Giorno <> 0 And Giorno1 <> 0 And Giorno2 = 0 And Giorno3 = 0 Then
                    Select Case dpAux
                        Case Is <= Giorno
                            dpAux = Giorno
                        Case Giorno + 1 To Giorno1
                            dpAux = Giorno1
                        Case Else
                            dpAux = Giorno
                            mpAux = mpAux + 1
                            Select Case mpAux
                                Case mese1
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select
                            Select Case mpAux
                                Case mese2
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select
                            Select Case mpAux
                                Case mese3
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select

                    End Select
                End If

                ' With a single threshold every due day becomes Giorno, in the same month or, if
                ' already past, in the next one.
                If Giorno <> 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
                    Select Case dpAux
                        Case Is <= Giorno
                            dpAux = Giorno
                        Case Else
                            dpAux = Giorno
                            mpAux = mpAux + 1
                            Select Case mpAux
                                Case mese1
                                    mpAux = mpAux + 1
                                    dpAux = 10
                                Case mese2
                                    mpAux = mpAux + 1
                                    dpAux = 10
                                Case mese2
                                    mpAux = mpAux + 1
                                    dpAux = 10
                            End Select

                    End Select
                End If

            End If
            ' This runs whether or not thresholds exist, so a due month equal to any excluded
            ' month becomes day 10 of the following month. Only the first matching case applies.
            Select Case mpAux
                Case mese1
                    mpAux = mpAux + 1
                    dpAux = 10
                Case mese2
                    mpAux = mpAux + 1
                    dpAux = 10
                Case mese3
                    mpAux = mpAux + 1
                    dpAux = 10
            End Select
            ' Normalises a month pushed to 13 by the shifts above.
            Select Case mpAux
                Case Is > 12
                    mpAux = mpAux - 12
                    apAux = apAux + 1
            End Select
            ' DateSerial with day 0 gives the last day of the previous month. Day 29 or 30 in February,
            ' day 30 in a 31-day month and day 31 in any month therefore all become that month's
            ' last day.
            Select Case dpAux
                Case Is < 29
                    DataPagamentoAUX = DateSerial(apAux, mpAux, dpAux)
                Case 29
                    If mpAux = 2 Then
                        DataPagamentoAUX = DateSerial(apAux, mpAux + 1, 0)
                    Else
                        DataPagamentoAUX = DateSerial(apAux, mpAux, dpAux)
                    End If
                Case 30
                    Select Case mpAux
                        Case 1, 2, 3, 5, 7, 8, 10, 12
                            DataPagamentoAUX = DateSerial(apAux, mpAux + 1, 0)
                        Case Else
                            DataPagamentoAUX = DateSerial(apAux, mpAux, dpAux)
                    End Select
                Case 31
                    DataPagamentoAUX = DateSerial(apAux, mpAux + 1, 0)
            End Select
            ' From here, failures in the date fallback are ignored rather than ending the loop.
            On Error Resume Next
            If IsNothing.IsNt(DataPagamentoAUX) Then
                DataPagamentoAUX = DateSerial(apAux, mpAux, dpAux)
            End If

            ' The count stored on each row is rrcd0's NrRate plus one, not the count from the
            ' terms.
            Nr = rrcd0.Fields("NrRate").Value + 1
            Dim rst As New ADODB.Recordset

            sqlS = "select * from " & NomeTabellaPagamento

            ' Selecting by debt and instalment number makes the write an upsert: an existing row
            ' is overwritten and a missing one is added.
            sqlS = sqlS & " where iddebito =  " & idDebito & " and RataNr = " & i
            ' Errors while writing the row skip just the failing statement and continue, so a row
            ' can be saved with some fields unchanged.
            On Error GoTo gestErrore
            rst.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rst.EOF Then
                rst.AddNew()
            End If
            rst.Fields("DataPagamento").Value = DateSerial(Year(DataPagamentoAUX), Month(DataPagamentoAUX), Day(DataPagamentoAUX))
            rst.Fields("iddata").Value = DataEmissione
            rst.Fields("idDebito").Value = idDebito
            rst.Fields("idFornitore").Value = idFornitore
            rst.Fields("NrRate").Value = Nr
            rst.Fields("RataNr").Value = i
            rst.Fields("idtransazione").Value = rrcd0.Fields("idtransazione").Value
            rst.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rst.Fields("IDPagamento").Value = IDPagamento
            ' Each instalment is the amount over the count rounded to cents, e.g.
            ' 1000 over 3 gives 333.33.
            rst.Fields("ImportoPagamento").Value = Round(ImportoDebito / NrRate, 2)
            ' ImportoRate tracks what is left of the passed amount after each rounded instalment.
            ' With 1000 over 3 instalments, 0.01 remains after the third.
            ImportoRate = ImportoRate - rst.Fields("ImportoPagamento").Value
            ' The last instalment takes rrcd0's ImportoPagamento plus the leftover remainder in
            ' place of the rounded share.
            If i = NrRate Then
                rst.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value + ImportoRate
            End If
            ApriDbSede.Stringa = rst.Fields("id").Value
            rst.Update()
            ' Read again after Update, so ApriDbSede.Stringa ends holding the id as it stands once
            ' the row is saved.
            ApriDbSede.Stringa = rst.Fields("id").Value
            rst.Close()
        Next
' Reached after the last instalment or on an error inside the loop. Either way, the terms
' recordset is closed before leaving.
finecd:
        rrcd7.Close()
        Exit Sub
gestErrore:
        ' Any error after the loop's write handler is set resumes at the next statement.
        Resume Next
    End Sub

End Module
