' Checks whether one accounting transaction, identified by branch and transaction number,
' balances, and forces it to balance when it does not. A grouped query sums deposits minus
' withdrawals for the transaction and returns a row only when that sum is not zero. Depending on
' the sign, the gap is added to one existing deposit or one existing withdrawal. The module-level
' sql string and the rrcd13 recordset are reused, and rrcd13 is closed before the method ends.
Partial Module GestionecambiProgetto


    Public Sub ControllaQuadraturaReg(ByVal C_Sede As Double, ByVal N_RegArr As Double)

        ' The ledger table name falls back to "Partitadoppia" when it has not been set.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' Both keys are needed to address a single transaction.
        If IsNothing.IsNt(N_RegArr) Or IsNothing.IsNt(C_Sede) Then Exit Sub

        ' From here on, failing steps are skipped silently.
        On Error Resume Next

        Dim rsQ As New ADODB.Recordset
        Dim cnx As New ADODB.Connection
        Dim d As Decimal

        cnx.Open(ApriDbSede.ConnServer & "Database=" & ApriDbSede.Nome_Db)


        ' The HAVING clause filters out balanced transactions, so an empty result means no change
        ' is needed.
        sql = "SELECT "
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( numerotransazione = " & N_RegArr
        sql = sql & vbCrLf & " and idsede = " & C_Sede
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        sql = sql & vbCrLf & " HAVING  "
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) <>0"

        rsQ.Open(sql, cnx, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        d = 0

        If rsQ.EOF Then

        Else

            If Not rsQ.EOF Then

                Dim numTrans As Long, Sede As Long, diff As Decimal

                numTrans = rsQ.Fields("numerotransazione").Value
                Sede = rsQ.Fields("idsede").Value
                diff = rsQ.Fields("Differenza").Value

                If IsNothing.IsNt(diff) = False Then

                    sql = "select idtransazione, "

                    ' A negative difference means withdrawals exceed deposits. For example,
                    ' deposits of 100 and withdrawals of 100.05 give -0.05, so one deposit grows
                    ' by 0.05.
                    If diff < 0 Then


                        sql = sql & vbCrLf & " eurodepositi"
                        sql = sql & vbCrLf & " from " & NomeContabilità
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " NumeroTransazione = " & numTrans
                        sql = sql & vbCrLf & " and idsede = " & Sede
                        sql = sql & vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                        sql = sql & vbCrLf & " order by eurodepositi "

                        rrcd13.Open(sql, cnx, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()

                            ' The ascending sort makes the first row the smallest positive
                            ' deposit.
                            rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + ((diff * -1))
                            rrcd13.Update()

                        End If


                    Else

                        ' A positive difference goes onto the lowest-valued nonzero withdrawal.
                        ' For example, a difference of 0.02 turns 50.00 into 50.02.
                        sql = sql & vbCrLf & " EuroPrelievi"
                        sql = sql & vbCrLf & " from " & NomeContabilità
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " NumeroTransazione = " & numTrans
                        sql = sql & vbCrLf & " and idsede = " & Sede
                        sql = sql & vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                        sql = sql & vbCrLf & " order by europrelievi  "

                        ' Errors on this path show their message and then resume.
                        On Error GoTo ERR_Rs

                        rrcd13.Open(sql, cnx, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()

                            rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + diff
                            rrcd13.Update()

                        End If


                    End If

                    rrcd13.Close()

                End If

            End If

        End If

        ' Silent mode returns so that errors on close never reach the message handler.
        On Error Resume Next

        rsQ.Close()
        cnx.Close()

        ' This stops normal flow from falling into the handler below.
        Exit Sub
ERR_Rs:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
