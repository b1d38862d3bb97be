' Allocates a supplier's payments that are not yet linked to an instalment across its open
' instalments, oldest first, and links each payment to the instalment it settled. For each payment
' in FornitoriRatePagamenti with IdDebito 0, the open rows of FornitoriPagamenti are read again
' and the payment is compared with each instalment's residual in date order. An exact match closes
' the instalment. A smaller payment closes a shortened instalment and books the rest as a new
' instalment. A larger payment closes the instalment and carries its remainder to the next one.
' The connection cn, the sql string and the recordsets rrcd0, rrcd1 and rrcd30 are shared module
' state, and errato decides after each write whether the procedure goes on.
Imports ADODB

Partial Module CalcolaScadenze


    ''' <summary>
    ''' C_temp is the IdFornitore filter and is joined into both queries as a number.
    ''' </summary>
    Private Sub AggiornaRateDebiti(ByVal C_temp As Double)
        ' Any runtime error jumps to errore, which sets errato and resumes at the statement after
        ' the one that failed. A failed Open, Update or AddNew is checked through errato, so the
        ' payment is not linked to an instalment that was not updated.
        On Error GoTo errore
        Dim errato As Boolean
        ' Rows with idValuta 1001 get their currency amount copied from the base amount first, so
        ' the ImportoPagatoVal read below matches ImportoPagato for them.
        sql = "UPDATE FornitoriRatePagamenti set  ImportoPagatoVal=ImportoPagato where idValuta = 1001   "
        cn.Execute(sql)
        sql = "SELECT     "
        sql = sql & vbNewLine & " ID"
        sql = sql & vbNewLine & " , IdRata"
        sql = sql & vbNewLine & " , IdDebito"
        sql = sql & vbNewLine & " , IdTransazione"
        sql = sql & vbNewLine & " , IdFornitore"
        sql = sql & vbNewLine & " , DataPagato"
        sql = sql & vbNewLine & " , ImportoPagato"
        sql = sql & vbNewLine & " , ImportoPagatoVal"
        sql = sql & vbNewLine & " , IDBanca"
        sql = sql & vbNewLine & " FROM  FornitoriRatePagamenti"
        sql = sql & vbNewLine & " WHERE    "
        ' Only payments not yet linked to an instalment are taken, and ordering by DataPagato
        ' allocates older payments first.
        sql = sql & vbNewLine & " IdDebito =0"
        sql = sql & vbNewLine & " And (IdFornitore =" & C_temp & ")"
        sql = sql & vbNewLine & " ORDER BY IdFornitore, DataPagato"
        With rrcd0
            errato = False
            ' A keyset cursor with pessimistic locking lets the payment row be edited in place by
            ' the .Update calls below. If rrcd0 is already open, Open fails, which sets errato and
            ' ends the procedure here.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If errato Then Exit Sub
            Dim ImportoPagato As Decimal
            Dim ImportoPagatoVal As Decimal
            Do While Not .EOF
                ImportoPagato = CDec(.Fields("ImportoPagato").Value)
                ImportoPagatoVal = CDec(.Fields("ImportoPagatoVal").Value)
                ' Applies the same 1001 reset to the instalment table before each payment's
                ' instalments are read.
                sql = "UPDATE FornitoriPagamenti set  ImportoPagatoVal=ImportoPagato where idValuta = 1001   "
                cn.Execute(sql)
                sql = "Select "
                sql = sql & vbNewLine & " *"
                sql = sql & vbNewLine & " FROM  FornitoriPagamenti"
                ' The instalments are reopened for every payment so that amounts written for the
                ' previous payment are seen, and instalments it fully paid drop out through this
                ' filter.
                sql = sql & vbNewLine & " WHERE  (ImportoPagamento>ImportoPagato)  "
                sql = sql & vbNewLine & " And (IdFornitore =" & C_temp & ")"
                sql = sql & vbNewLine & " ORDER BY IdFornitore, DataPagamento, IdData"
                errato = False
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Closing rrcd0 before leaving keeps the shared recordset reusable on the next
                ' call.
                If errato Then .Close() : Exit Sub
                Dim ImportoPagamento As Decimal
                Dim ImportoPagamentoVal As Decimal
                Do While Not rrcd1.EOF
                    ' Residual still due on the instalment, for example ImportoPagamento 500 with
                    ' ImportoPagato 200 gives 300.
                    ImportoPagamento = CDec(rrcd1.Fields("ImportoPagamento").Value - rrcd1.Fields("ImportoPagato").Value)
                    ImportoPagamentoVal = CDec(rrcd1.Fields("ImportoPagamentoVal").Value - rrcd1.Fields("ImportoPagatoVal").Value)
                    ' For currency 1001 the currency residual is forced equal to the base
                    ' residual.
                    If rrcd1.Fields("idValuta").Value = 1001 Then ImportoPagamentoVal = ImportoPagamento
                    errato = False
                    ' The three cases compare the instalment's residual with the payment: equal,
                    ' larger or smaller.
                    Select Case ImportoPagamento
                        Case ImportoPagato
                            ImportoPagamento = ImportoPagamento - ImportoPagato
                            ImportoPagamentoVal = ImportoPagamentoVal - ImportoPagatoVal
                            rrcd1.Fields("ImportoPagato").Value = rrcd1.Fields("ImportoPagato").Value + ImportoPagato
                            rrcd1.Fields("ImportoPagatoVal").Value = rrcd1.Fields("ImportoPagatoVal").Value + ImportoPagatoVal
                            rrcd1.Fields("DataPagato").Value = .Fields("DataPagato").Value
                            rrcd1.Update()
                            ' A failed instalment update is cancelled and leaves the instalment
                            ' loop, so the payment keeps IdDebito 0 and is picked up again by the
                            ' IdDebito = 0 query on a later call.
                            If errato Then rrcd1.CancelUpdate() : Exit Do
                            On Error GoTo errore
                            .Fields("IdDebito").Value = rrcd1.Fields("IdDebito").Value
                            .Fields("IdRata").Value = rrcd1.Fields("Id").Value
                            .Update()
                            ' Zero marks the payment as fully used.
                            ImportoPagato = 0
                            Exit Do
                        Case Is > ImportoPagato
                            ' The instalment is cut down to what is now paid so that it closes.
                            ' For example, amount 500, paid 200 and payment 100 give
                            ' ImportoPagamento 300 and ImportoPagato 300, and the remaining 200
                            ' becomes a new instalment below.
                            rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagato").Value + ImportoPagato
                            rrcd1.Fields("ImportoPagamentoVal").Value = rrcd1.Fields("ImportoPagatoVal").Value + ImportoPagatoVal
                            rrcd1.Fields("ImportoPagato").Value = rrcd1.Fields("ImportoPagato").Value + ImportoPagato
                            rrcd1.Fields("ImportoPagatoVal").Value = rrcd1.Fields("ImportoPagatoVal").Value + ImportoPagatoVal
                            rrcd1.Fields("DataPagato").Value = .Fields("DataPagato").Value
                            rrcd1.Update()
                            If errato Then rrcd1.CancelUpdate() : Exit Do
                            On Error GoTo errore
                            ' The payment is linked only when IsNt returns True for its IdDebito.
                            If IsNt(.Fields("IdDebito").Value) Then
                                .Fields("IdDebito").Value = rrcd1.Fields("IdDebito").Value
                                .Fields("IdRata").Value = rrcd1.Fields("Id").Value
                            End If
                            .Update()
                            ImportoPagamento = ImportoPagamento - ImportoPagato
                            ImportoPagamentoVal = ImportoPagamentoVal - ImportoPagatoVal
                            ' A negative currency remainder falls back to the base remainder.
                            If ImportoPagamentoVal < 0 Then ImportoPagamentoVal = ImportoPagamento

                            ' The instalment's fields are copied into locals so that the new row
                            ' repeats its debt, schedule, currency and flags.
                            Dim idDebito As Integer = rrcd1.Fields("idDebito").Value
                            Dim NRrate As Integer = rrcd1.Fields("NrRate").Value
                            Dim RataNr As Integer = rrcd1.Fields("RataNr").Value
                            Dim IdData As Date = rrcd1.Fields("IdData").Value
                            Dim DataPagamento As Date = rrcd1.Fields("DataPagamento").Value
                            Dim ImportoPagamento1 As Decimal = ImportoPagamento
                            Dim ImportoPagamentoVal1 As Decimal = ImportoPagamentoVal
                            Dim IDPagamento As Integer = rrcd1.Fields("idpagamento").Value
                            Dim TassoC As Decimal = rrcd1.Fields("Tassoc").Value
                            ' TassoC becomes 1 when IsNt returns True for it.
                            If IsNt(TassoC) Then TassoC = 1
                            ' Nothing assigned to a Decimal or Boolean gives 0 or False, so the
                            ' new instalment starts with IDBanca 0, not paid and with nothing
                            ' paid.
                            Dim IDBanca As Decimal = Nothing
                            Dim Pagato As Boolean = False
                            Dim ImportoPagatoNuovo As Decimal = Nothing
                            Dim ImportoPagatoValNuovo As Decimal = Nothing
                            Dim idprogettoRendiconto As Double = rrcd1.Fields("idprogettoRendiconto").Value
                            Dim idTransazione As Double = rrcd1.Fields("idTransazione").Value
                            Dim idsede As Integer = rrcd1.Fields("idsede").Value
                            Dim IdValuta As Integer = rrcd1.Fields("idValuta").Value
                            Dim numerofattura As String = ""
                            If Not IsDBNull(rrcd1.Fields("numerofattura").Value) Then numerofattura = rrcd1.Fields("numerofattura").Value
                            Dim Bloccata As Boolean = rrcd1.Fields("Bloccata").Value
                            Dim riba As Boolean = rrcd1.Fields("riba").Value
                            Dim Presentata As Boolean = rrcd1.Fields("Presentata").Value
                            ' The id=0 filter opens an empty keyset only to give AddNew a cursor.
                            sql = "Select  *  FROM  FornitoriPagamenti  WHERE  id=0  "
                            errato = False
                            rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                            rrcd30.AddNew()
                            rrcd30.Fields("IdDebito").Value = idDebito
                            rrcd30.Fields("IdFornitore").Value = C_temp
                            rrcd30.Fields("NRrate").Value = NRrate
                            rrcd30.Fields("RataNr").Value = RataNr
                            rrcd30.Fields("IdData").Value = IdData
                            rrcd30.Fields("DataPagamento").Value = DataPagamento
                            rrcd30.Fields("ImportoPagamento").Value = ImportoPagamento1
                            rrcd30.Fields("ImportoPagamentoVal").Value = ImportoPagamentoVal1
                            rrcd30.Fields("IdValuta").Value = IdValuta
                            rrcd30.Fields("TassoC").Value = TassoC
                            rrcd30.Fields("IDPagamento").Value = IDPagamento

                            rrcd30.Fields("IDBanca").Value = IDBanca
                            rrcd30.Fields("Pagato").Value = Pagato
                            rrcd30.Fields("ImportoPagato").Value = ImportoPagatoNuovo
                            rrcd30.Fields("ImportoPagatoVal").Value = ImportoPagatoValNuovo

                            rrcd30.Fields("idprogettoRendiconto").Value = idprogettoRendiconto
                            rrcd30.Fields("idTransazione").Value = idTransazione
                            rrcd30.Fields("idsede").Value = idsede
                            rrcd30.Fields("numerofattura").Value = numerofattura
                            rrcd30.Fields("Bloccata").Value = Bloccata
                            rrcd30.Fields("riba").Value = riba
                            rrcd30.Fields("Presentata").Value = Presentata
                            rrcd30.Fields("Seleziona").Value = 0
                            rrcd30.Update()
                            ' If the insert fails, the remainder is added back to the original
                            ' instalment so the amount due is not lost, for example 300 + 200
                            ' restores 500.
                            If errato Then
                                rrcd30.CancelUpdate()
                                rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagamento").Value + ImportoPagamento1
                                rrcd1.Fields("ImportoPagamentoVal").Value = rrcd1.Fields("ImportoPagamentoVal").Value + ImportoPagamentoVal1
                                rrcd1.Update()
                            End If
                            rrcd30.Close()
                            ' All four amounts go back to 0, and the loop is left because the
                            ' payment is used up.
                            ImportoPagato = Nothing
                            ImportoPagamento = Nothing
                            ImportoPagatoVal = Nothing
                            ImportoPagamentoVal = Nothing
                            Exit Do
                        Case Else
                            If rrcd1.EOF Then Exit Do
                            ' The payment is larger than the residual, so the instalment is paid
                            ' off by its residual and the payment is linked to it. For example, a
                            ' payment of 400 against a residual of 300 leaves 100 for the next
                            ' instalment. When several instalments are paid this way, IdRata ends
                            ' up pointing to the last one.
                            rrcd1.Fields("ImportoPagato").Value = rrcd1.Fields("ImportoPagato").Value + ImportoPagamento
                            rrcd1.Fields("ImportoPagatoVal").Value = rrcd1.Fields("ImportoPagatoVal").Value + ImportoPagamentoVal
                            rrcd1.Fields("DataPagato").Value = .Fields("DataPagato").Value
                            rrcd1.Update()
                            If errato Then rrcd1.CancelUpdate() : Exit Do
                            On Error GoTo errore
                            .Fields("IdDebito").Value = rrcd1.Fields("IdDebito").Value
                            .Fields("IdRata").Value = rrcd1.Fields("Id").Value
                            .Update()
                            ImportoPagato = ImportoPagato - ImportoPagamento
                            ImportoPagatoVal = ImportoPagatoVal - ImportoPagamentoVal
                            ' The loop stops as soon as the payment is exactly used up.
                            If ImportoPagato = 0 Then Exit Do
                            If rrcd1.EOF Then Exit Do
                            ' Moves to the next open instalment. If none is left, the loop ends
                            ' with the remainder unallocated while the payment stays linked.
                            rrcd1.MoveNext()
                    End Select
                Loop
                ' rrcd1 is closed before the next payment so that it can be reopened with fresh
                ' amounts.
                rrcd1.Close()
                .MoveNext()
            Loop
            .Close()
        End With
        ' Keeps normal flow out of the error handler.
        Exit Sub
errore:
        errato = True
        ' Execution continues after the failing statement, so every caller of a write checks
        ' errato itself.
        Resume Next
    End Sub
End Module
