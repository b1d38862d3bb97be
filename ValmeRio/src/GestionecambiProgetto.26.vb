' Balances the reporting amounts (DareRendiconto and AvereRendiconto) of each unlocked row dated
' after the balance date, treating all rows that share NumeroTransazione and IdSede as one
' transaction. It first seeds 0.01 placeholders. Set-based UPDATEs then move each transaction's
' whole difference onto one chosen row, trying accounts by IdMastro in a fixed order. A recordset
' loop fixes the transactions still out of balance while it updates the progress bar and label on
' CambiApplicaEsercizioAperto, and a last step resets euro rows to their euro amounts. The
' procedure works through state declared outside it: sql, the open connection cn, the recordset
' rrcd13, the counters P and PP, the table name and the two date values. Order matters, because
' each balancing UPDATE only matches transactions that are still out of balance, so a stage that
' fixes a transaction removes it from every later stage.
Imports ADODB

Partial Module GestionecambiProgetto

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its result is the rewritten rows in the table named
    ''' by NomeContabilità, which every statement below works on.
    ''' </summary>
    Public Sub ControllaQuadraturaTuttoFast()

        ' The table name is placed directly into every SQL text, so it gets a default of
        ' Partitadoppia, when IsNt returns true, before any statement is built.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' From here on, a failing Execute, field access or form update is skipped and execution
        ' goes on with the next statement. A failed stage therefore does not stop the later ones,
        ' and no error is reported.
        On Error Resume Next
        ' Rows that have a euro deposit but a zero reporting debit and no positive credit get a
        ' debit of 0.01. The balancing queries below only adjust rows with DareRendiconto > 0, so
        ' this makes such rows eligible. Rows dated on or before F_DataBilancio and locked rows
        ' are left alone.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = .01 where (DareRendiconto = 0 and EuroDepositi > 0 and not AvereRendiconto > 0) "
        sql &= vbCrLf & " AND"
        sql &= vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)
        sql &= vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' Mirror of the step above for withdrawals: a zero AvereRendiconto on a row with
        ' EuroPrelievi > 0 and no positive debit becomes 0.01.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = .01 where (AvereRendiconto = 0 and EuroPrelievi > 0 and not DareRendiconto > 0) "
        sql &= vbCrLf & " AND"
        sql &= vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)
        sql &= vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        On Error Resume Next
        ' First debit-side pass. It targets transactions whose euro sides balance (deposits minus
        ' withdrawals sum to 0) but whose reporting credit exceeds the reporting debit. The whole
        ' shortfall is added to one debit row on an account with IdMastro 4. Example: debits
        ' 100.00 and credits 100.50 give Avere-Dare = 0.50, so a 100.00 debit becomes 100.50 and
        ' the transaction sums to zero.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " DareRendiconto = DareRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        ' The date bound in these balancing passes is Id_DataBilancio. This is a separate value
        ' from the F_DataBilancio used by the placeholder statements, the check query and the euro
        ' reset.
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql &= vbCrLf + " And DareRendiconto > 0"
        ' The target is the row whose IdTransazione matches a TOP 1 subquery, so at most the one
        ' picked row per transaction is changed. ORDER BY DareRendiconto DESC picks the largest
        ' pure debit (credit 0), so the added amount is the smallest share of the value it
        ' changes.
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And C2.IdMastro=4"
        sql &= vbCrLf + " And AvereRendiconto =0"
        sql &= vbCrLf + " And DareRendiconto >0"
        sql &= vbCrLf + " ORDER BY DareRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' Same correction with IdMastro 3. Transactions fixed by the IdMastro 4 pass now sum to
        ' zero and fail the < 0 test, so they are not adjusted twice.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " DareRendiconto = DareRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql &= vbCrLf + " And DareRendiconto > 0"
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And C2.IdMastro=3"
        sql &= vbCrLf + " And AvereRendiconto =0"
        sql &= vbCrLf + " And DareRendiconto >0"
        sql &= vbCrLf + " ORDER BY DareRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' Fallback to accounts with IdMastro 2, for transactions that had no suitable debit row in
        ' IdMastro 4 or 3.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " DareRendiconto = DareRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql &= vbCrLf + " And DareRendiconto > 0"
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And C2.IdMastro=2"
        sql &= vbCrLf + " And AvereRendiconto =0"
        sql &= vbCrLf + " And DareRendiconto >0"
        sql &= vbCrLf + " ORDER BY DareRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' Last debit-side fallback. It drops the join with Conti, so the largest debit row with
        ' zero credit on any account takes the shortfall.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " DareRendiconto = DareRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql &= vbCrLf + " And DareRendiconto > 0"
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And AvereRendiconto =0"
        sql &= vbCrLf + " And DareRendiconto >0"
        sql &= vbCrLf + " ORDER BY DareRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)


        ' Credit-side counterpart. When the reporting debit exceeds the credit, the excess is
        ' added to the largest pure credit row, trying IdMastro 1, then 2, then any account.
        ' Example: debits 200.00 and credits 199.99 give Dare-Avere = 0.01 > 0, so a 199.99 credit
        ' becomes 200.00.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " AvereRendiconto = AvereRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql &= vbCrLf + " And AvereRendiconto > 0"
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And C2.IdMastro=1"
        sql &= vbCrLf + " And AvereRendiconto >0"
        sql &= vbCrLf + " And DareRendiconto =0"
        sql &= vbCrLf + " ORDER By AvereRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)

        ' IdMastro 2 pass. It only matches transactions the IdMastro 1 pass left with a positive
        ' difference.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " AvereRendiconto = AvereRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql &= vbCrLf + " And AvereRendiconto > 0"
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And C2.IdMastro=2"
        sql &= vbCrLf + " And AvereRendiconto >0"
        sql &= vbCrLf + " And DareRendiconto =0"
        sql &= vbCrLf + " ORDER By AvereRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)

        ' Final credit-side fallback without the Conti join: any row with a positive credit and
        ' zero debit can absorb the excess.
        sql = " UPDATE " & NomeContabilità & ""
        sql &= vbCrLf + " SET"
        sql &= vbCrLf + " AvereRendiconto = AvereRendiconto "
        sql &= vbCrLf + " + (SELECT Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql &= vbCrLf + " WHERE "
        sql &= vbCrLf + " DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbCrLf + " And "
        sql &= vbCrLf + " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql &= vbCrLf + " And  "
        sql &= vbCrLf + " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql &= vbCrLf + " And AvereRendiconto > 0"
        sql &= vbCrLf + " And IdTransazione = "
        sql &= vbCrLf + " (Select TOP 1 IdTransazione"
        sql &= vbCrLf + " FROM " & NomeContabilità & " p2"
        sql &= vbCrLf + " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf + " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql &= vbCrLf + " And AvereRendiconto >0"
        sql &= vbCrLf + " And DareRendiconto =0"
        sql &= vbCrLf + " ORDER By AvereRendiconto DESC"
        sql &= vbCrLf + " )"
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)

        ' The progress bar restarts at zero for the row-by-row phase that follows.
        CambiApplicaEsercizioAperto.ProgressBar1.Value = 0

        Dim rs As Recordset = New Recordset
        ' A second connection, cn1, runs the grouped check query and the closing euro updates.
        ' Single rows are edited through rrcd13 on cn.
        Dim cn1 As Connection = New Connection
        cn1.Open(ConnServer & "Database=" & Nome_Db)
        Dim contarecord As Integer
        Dim differenza As Decimal
        Dim idsede, Numerotransazione As Integer

        ' ***************************************************************
        ' controllo quadratura
        ' ***************************************************************

        ' controllo le transazioni che non quadrano

        sql = "SELECT "
        ' Lists each transaction after F_DataBilancio that is still out of balance after the
        ' set-based passes, with differenza = total debit minus total credit. The HAVING clause
        ' drops exact zeros and NULL sums, so the loop below always sees a nonzero difference.
        sql &= vbCrLf + " sum(DareRendiconto-AvereRendiconto) as differenza,"
        sql &= vbCrLf + " NumeroTransazione,"
        sql &= vbCrLf + " idsede"
        sql &= vbCrLf + " FROM " & NomeContabilità & " "
        sql &= vbCrLf + " where "
        sql &= vbCrLf + " datatransazione   > " & StringaData(F_DataBilancio)
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        sql &= vbCrLf + " group BY "
        sql &= vbCrLf + " NumeroTransazione,"
        sql &= vbCrLf + " idsede"
        sql &= vbCrLf + " having"
        sql &= vbCrLf + " sum(DareRendiconto-AvereRendiconto) > 0 "
        sql &= vbCrLf + " or "
        sql &= vbCrLf + " sum(DareRendiconto-AvereRendiconto) < 0 "
        sql &= vbCrLf + " ORDER BY "
        sql &= vbCrLf + " NumeroTransazione,"
        sql &= vbCrLf + " idsede"

        ' A keyset cursor is opened so that RecordCount gives the real count after MoveLast.
        rs.Open(sql, cn1, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        contarecord = 0
        If rs.EOF = False Then
            rs.MoveLast()
            ' P is the progress step per transaction, found by splitting 10000 evenly: with 4
            ' transactions P is 2500. On an empty result P stays 0 and the loop is skipped.
            P = rs.RecordCount
            contarecord = P
            P = System.Math.Round(10000 / P, 6)
            rs.MoveFirst()

        End If

        ' The label shows how many transactions are still out of balance before the loop starts.
        CambiApplicaEsercizioAperto.Label2.Text = contarecord
        CambiApplicaEsercizioAperto.Label2.Refresh()

        CambiApplicaEsercizioAperto.ProgressBar1.Visible = True
        differenza = 0

        CambiApplicaEsercizioAperto.Label2.Text = contarecord & "                 in Valuta " & differenza
        CambiApplicaEsercizioAperto.Label2.Refresh()

        If rs.EOF = True Then
        Else

            Do While rs.EOF = False
                ' These grouping keys identify the transaction whose rows the inner query reopens.
                Numerotransazione = rs.Fields("numerotransazione").Value
                idsede = rs.Fields("idsede").Value
                differenza = rs.Fields("Differenza").Value

                ' The label is refreshed on each pass so the difference being fixed stays visible
                ' while the loop runs.
                CambiApplicaEsercizioAperto.Label2.Text = contarecord & "                 in Valuta " & differenza
                CambiApplicaEsercizioAperto.Label2.Refresh()

                If Not IsNt(differenza) Then


                    sql = "select idtransazione, "
                    ' A negative differenza means credit exceeds debit, so the shortfall goes onto
                    ' the row with the largest positive DareRendiconto. Example: differenza -0.03
                    ' and a top debit of 50.00 give 50.03.
                    If differenza < 0 Then
                        sql &= vbCrLf + " DareRendiconto"
                        sql &= vbCrLf + " from " & NomeContabilità
                        sql &= vbCrLf + " where "
                        sql &= vbCrLf + " NumeroTransazione = " & Numerotransazione
                        sql &= vbCrLf + " and idsede = " & idsede
                        sql &= vbCrLf + " and DareRendiconto > 0 and not DareRendiconto is null "
                        sql &= vbCrLf + " order by DareRendiconto desc"

                        ' rrcd13 is opened on cn with a pessimistic lock. It is shared state and
                        ' has to be closed before the next transaction reopens it.
                        rrcd13.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If Not rrcd13.EOF Then
                            rrcd13.MoveFirst()

                            ' Multiplying by -1 turns the negative difference into the positive
                            ' amount to add, so the debit grows by exactly the gap.
                            rrcd13.Fields("DareRendiconto").Value = rrcd13.Fields("DareRendiconto").Value + (differenza * -1)

                            ' The edited row is passed to Cn_rrcd1Update to be written back.
                            Cn_rrcd1Update(rrcd13)

                        End If ' If Not rrcd13.EOF Then

                    Else
                        ' A positive differenza means debit exceeds credit, so it is added to the
                        ' row with the largest nonzero AvereRendiconto. Example: differenza 0.02
                        ' and a top credit of 80.00 give 80.02. Because this filter is <> 0 rather
                        ' than > 0, a negative credit can be chosen when no positive one exists.
                        sql &= vbCrLf + " AvereRendiconto"
                        sql &= vbCrLf + " from " & NomeContabilità
                        sql &= vbCrLf + " where "
                        sql &= vbCrLf + " NumeroTransazione = " & Numerotransazione
                        sql &= vbCrLf + " and idsede = " & idsede
                        sql &= vbCrLf + " and AvereRendiconto <> 0 and not AvereRendiconto is null"
                        sql &= vbCrLf + " order by AvereRendiconto desc "
                        rrcd13.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If Not rrcd13.EOF Then
                            rrcd13.MoveFirst()

                            rrcd13.Fields("AvereRendiconto").Value = rrcd13.Fields("AvereRendiconto").Value + differenza

                            Cn_rrcd1Update(rrcd13)

                        End If ' If Not rrcd13.EOF Then
                    End If 'if differenza < 0 then
                    ' The recordset is closed whether or not a row was found, so the next
                    ' iteration can reopen it.
                    rrcd13.Close()

                End If ' If Not IsNt(differenza) Then

                On Error Resume Next
                ' PP adds up the progress steps and sets the bar value after each transaction.
                PP = PP + P
                ' Rounding can make P slightly too large. With 7 records P is 1428.571429, and
                ' seven steps reach 10000.000003, so the value is held at 10000 instead.
                If PP > 10000 Then
                    PP = 10000
                End If
                CambiApplicaEsercizioAperto.ProgressBar1.Value = PP
                ' Moves to the next unbalanced transaction. The loop ends at EOF.
                rs.MoveNext()

            Loop
        End If

        rs.Close()

        'In valuta

        sql = " Update " & NomeContabilità & "  set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' and not AvereRendiconto = EuroPrelievi "
        sql &= vbCrLf + " AND"
        sql &= vbCrLf + " datatransazione   > " & StringaData(F_DataBilancio)
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn1.Execute(sql)

        ' Debit counterpart for euro rows: DareRendiconto is set equal to EuroDepositi, with the
        ' same date, lock and NULL rules.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
        sql &= vbCrLf + " AND"
        sql &= vbCrLf + " datatransazione   > " & StringaData(F_DataBilancio)
        sql &= vbCrLf + " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn1.Execute(sql)

        ' cn1 is closed here. cn stays open because it is shared module state.
        cn1.Close()
        ' Exit Sub keeps normal flow from running into the errTag block.
        Exit Sub
errTag:
        ' Shows the error text, then Resume Next continues with the statement after the one that
        ' failed.
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
