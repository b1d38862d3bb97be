' Realigns the euro amounts in the accounting table named by NomeContabilità so that each
' transaction balances in euro. A transaction is identified by NumeroTransazione plus IdSede, and
' only rows after the balance date are touched. Set-based UPDATEs on cn first give zero-euro lines
' a 0.01 minimum and round the amount columns to two decimals. They then move any euro imbalance
' onto one line, for transactions that already balance in original amounts, trying account groups
' by IdMastro in a fixed order. A second pass reads the transactions that are still unbalanced
' through a separate connection. It corrects them row by row and reports progress on
' CambiApplicaEsercizioAperto. Finally, for euro-currency rows, the euro amounts are copied into
' the report columns.
Partial Module GestionecambiProgetto
    Sub ControllaArrotondamentoTuttiFast()
        ' Every statement below builds its table name from NomeContabilità, so the Partitadoppia
        ' default applies whenever IsNt is true for it.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' Una pezzo di gestione arrotondamenti
        On Error Resume Next
        ' A line with a positive original deposit whose euro conversion came out as zero gets
        ' 0.01, so it still counts in the euro sums. The condition Not EuroPrelievi > 0 is unknown
        ' when EuroPrelievi is NULL, so such rows are skipped. On Error Resume Next is active, so
        ' a failing statement here or later does not stop the remaining steps.
        sql = " Update " & NomeContabilità & "  Set Eurodepositi = .01 where (eurodepositi = 0 And importodepositi > 0 And Not EuroPrelievi > 0) "
        sql += vbCrLf & " And"
        sql += vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"

        cn.Execute(sql)

        ' Mirror of the previous step for withdrawals: a positive ImportoPrelievi with zero
        ' EuroPrelievi becomes 0.01, unless the row already has a positive euro deposit.
        sql = " Update " & NomeContabilità & "  Set EuroPrelievi = .01 where (euroPrelievi = 0 And importoPrelievi > 0 And Not EuroDepositi > 0) "
        sql += vbCrLf & " And"
        sql += vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"

        cn.Execute(sql)

        ' Rounding happens before the balancing queries, so their sums compare two-decimal values;
        ' for example, 12.3467 becomes 12.35. These rounding steps filter on Id_DataBilancio and
        ' definito, while the earlier steps use F_DataBilancio.
        sql = "update " & NomeContabilità & " Set Eurodepositi = Round(Eurodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"


        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set EuroPrelievi = Round(EuroPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"


        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set Importodepositi = Round(Importodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"


        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set ImportoPrelievi = Round(ImportoPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"


        cn.Execute(sql)

        ' The report columns are rounded under the ReportLocked flag instead of definito, so
        ' locked report lines keep their stored values.
        sql = "update " & NomeContabilità & " Set DareRendiconto = Round(DareRendiconto, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)
        sql = "update " & NomeContabilità & " Set AvereRendiconto = Round(AvereRendiconto, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)


        ' This handles transactions that balance in original amounts but whose euro deposits fall
        ' short. The full shortfall, Sum(EuroPrelievi-EuroDepositi), is added to the single row
        ' with the largest EuroDepositi among rows with no withdrawal in an IdMastro=4 account.
        ' Example: euro deposits 100.00 against withdrawals 100.01 gives -0.01, so 0.01 is added
        ' and the largest deposit becomes 100.01. All three subqueries sum every row of the
        ' transaction, regardless of date.
        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroDepositi = EuroDepositi "
        sql += vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql += vbCrLf & " And EuroDepositi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And C2.IdMastro=4"
        sql += vbCrLf & " And EuroPrelievi =0"
        sql += vbCrLf & " And EuroDepositi >0"
        sql += vbCrLf & " ORDER BY EuroDepositi DESC"
        sql += vbCrLf & " )"

        cn.Execute(sql)

        ' Once a transaction has been fixed, its euro sum is zero and the < 0 test excludes it.
        ' Running these statements in sequence therefore gives the preference IdMastro 4, then 3,
        ' then 2, then any account.
        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroDepositi = EuroDepositi "
        sql += vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql += vbCrLf & " And EuroDepositi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And C2.IdMastro=3"
        sql += vbCrLf & " And EuroPrelievi =0"
        sql += vbCrLf & " And EuroDepositi >0"
        sql += vbCrLf & " ORDER BY EuroDepositi DESC"
        sql += vbCrLf & " )"

        cn.Execute(sql)

        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroDepositi = EuroDepositi "
        sql += vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql += vbCrLf & " And EuroDepositi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And C2.IdMastro=2"
        sql += vbCrLf & " And EuroPrelievi =0"
        sql += vbCrLf & " And EuroDepositi >0"
        sql += vbCrLf & " ORDER BY EuroDepositi DESC"
        sql += vbCrLf & " )"

        cn.Execute(sql)

        ' Last fallback for deposit shortfalls. It has no join to Conti, so the largest
        ' pure-deposit line of the transaction is chosen whatever its account.
        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroDepositi = EuroDepositi "
        sql += vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql += vbCrLf & " And EuroDepositi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And EuroPrelievi =0"
        sql += vbCrLf & " And EuroDepositi >0"
        sql += vbCrLf & " ORDER BY EuroDepositi DESC"
        sql += vbCrLf & " )"

        cn.Execute(sql)


        ' Opposite case: deposits exceed withdrawals in euro while the original amounts balance.
        ' The excess, Sum(EuroDepositi-EuroPrelievi), is added to the largest pure-withdrawal line
        ' in an IdMastro=1 account. Example: a difference of 0.02 turns 40.00 into 40.02.
        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroPrelievi = EuroPrelievi "
        sql += vbCrLf & " + (SELECT Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql += vbCrLf & " And EuroPrelievi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And C2.IdMastro=1"
        sql += vbCrLf & " And EuroPrelievi >0"
        sql += vbCrLf & " And EuroDepositi =0"
        sql += vbCrLf & " ORDER By EuroPrelievi DESC"
        sql += vbCrLf & " )"
        cn.Execute(sql)

        ' Same correction, restricted to IdMastro=2. It only reaches transactions that the
        ' IdMastro=1 step left with a positive difference.
        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroPrelievi = EuroPrelievi "
        sql += vbCrLf & " + (SELECT Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql += vbCrLf & " And EuroPrelievi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And C2.IdMastro=2"
        sql += vbCrLf & " And EuroPrelievi >0"
        sql += vbCrLf & " And EuroDepositi =0"
        sql += vbCrLf & " ORDER By EuroPrelievi DESC"
        sql += vbCrLf & " )"
        cn.Execute(sql)

        ' Final withdrawal fallback, with no account filter. The withdrawal side tries only
        ' IdMastro 1 and 2 before this step.
        sql = " UPDATE " & NomeContabilità & ""
        sql += vbCrLf & " SET"
        sql += vbCrLf & " EuroPrelievi = EuroPrelievi "
        sql += vbCrLf & " + (SELECT Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And "
        sql += vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql += vbCrLf & " And  "
        sql += vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql += vbCrLf & " And EuroPrelievi > 0"
        sql += vbCrLf & " And IdTransazione = "
        sql += vbCrLf & " (Select TOP 1 IdTransazione"
        sql += vbCrLf & " FROM " & NomeContabilità & " p2"
        sql += vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql += vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql += vbCrLf & " And EuroPrelievi >0"
        sql += vbCrLf & " And EuroDepositi =0"
        sql += vbCrLf & " ORDER By EuroPrelievi DESC"
        sql += vbCrLf & " )"
        cn.Execute(sql)

        Dim W_DataStart As String
        W_DataStart = DataStartElaborazioneCambi()
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim cn1 As ADODB.Connection
        ' apri db del filtro transazioni
        '*****************************************************************************************************
        cn1 = New ADODB.Connection
        ' The list of unbalanced transactions is read on cn1, while the row edits inside the loop
        ' go through rrcd13 on cn.
        cn1.Open(ConnServer & "Database=" & Nome_Db)

        ' This catches whatever the set-based steps left unbalanced, including transactions whose
        ' original amounts do not balance and rows before Id_DataBilancio but after
        ' F_DataBilancio. The HAVING clause keeps strictly non-zero sums, so a group summing to
        ' zero or NULL never enters the loop.
        sql = "Select "
        sql += vbCrLf & " sum(eurodepositi-europrelievi) As differenza,"
        sql += vbCrLf & " NumeroTransazione,"
        sql += vbCrLf & " idsede"
        sql += vbCrLf & " FROM " & NomeContabilità & " "
        sql += vbCrLf & " where "
        sql += vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)
        sql += vbCrLf & " And (definito= 0 Or definito Is null)"
        sql += vbCrLf & " group BY "
        sql += vbCrLf & " NumeroTransazione,"
        sql += vbCrLf & " idsede"
        sql += vbCrLf & " having"
        sql += vbCrLf & " sum(eurodepositi-europrelievi) > 0 "
        sql += vbCrLf & " Or "
        sql += vbCrLf & " sum(eurodepositi-europrelievi) < 0 "
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " NumeroTransazione,"
        sql += vbCrLf & " idsede"

        ' A keyset cursor is used, so RecordCount is valid after MoveLast below.
        rs.Open(sql, cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        P = 0 : PP = 0
        Dim ContaTutto As Decimal
        ' With an empty result, P stays 0, the loop does not run and the progress bar is only made
        ' visible.
        If Not rs.EOF Then
            rs.MoveLast()
            P = rs.RecordCount
            ContaTutto = P
            CambiApplicaEsercizioAperto.Label2.Text = "Diff. " & ContaTutto
            CambiApplicaEsercizioAperto.Label2.Refresh()
            ' P becomes the per-row increment, so PP reaches about 10000 after the last row. With
            ' 400 groups, P is 25; with 3 groups, P is 3333.333333.
            P = Math.Round(10000 / P, 6)
            rs.MoveFirst()
        End If
        CambiApplicaEsercizioAperto.ProgressBar1.Visible = True
        Dim idtransazione, IdSede As Integer
        Dim Diff As New Decimal
        Do While Not rs.EOF
            ' The group's NumeroTransazione is held in idtransazione and used below as the
            ' NumeroTransazione filter, not as an IdTransazione.
            idtransazione = rs!numerotransazione
            IdSede = rs!idsede
            Diff = rs!Differenza
            CambiApplicaEsercizioAperto.Label2.Text = "Diff. " & ContaTutto & " € " & Diff
            CambiApplicaEsercizioAperto.Label2.Refresh()
            If Not IsNt(Diff) Then
                sql = "Select idtransazione, "
                ' A negative difference means euro withdrawals exceed deposits. The largest
                ' positive deposit line takes the whole gap, so -0.02 turns 50.00 into 50.02 and
                ' the group then sums to zero.
                If Diff < 0 Then
                    sql += vbCrLf & " eurodepositi"
                    sql += vbCrLf & " from " & NomeContabilità
                    sql += vbCrLf & " where "
                    sql += vbCrLf & " NumeroTransazione = " & idtransazione
                    sql += vbCrLf & " And idsede = " & IdSede
                    sql += vbCrLf & " And eurodepositi > 0 And Not eurodepositi Is null "
                    sql += vbCrLf & " order by eurodepositi desc"
                    ' rrcd13 is opened fresh for each group and closed below before the next
                    ' iteration reopens it.
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd13.EOF Then
                        rrcd13.MoveFirst()
                        ' Only the first row, the largest deposit, is changed. Cn_rrcd1Update
                        ' receives the edited record.
                        rrcd13!eurodepositi += (Diff * -1)
                        Cn_rrcd1Update(rrcd13)
                    End If
                Else
                    ' Because zero sums are excluded, this branch always has a positive Diff,
                    ' meaning deposits exceed withdrawals. The filter is <> 0 rather than > 0, but
                    ' the descending order puts the largest withdrawal first.
                    sql += vbCrLf & " EuroPrelievi"
                    sql += vbCrLf & " from " & NomeContabilità
                    sql += vbCrLf & " where "
                    sql += vbCrLf & " NumeroTransazione = " & idtransazione
                    sql += vbCrLf & " And idsede = " & IdSede
                    sql += vbCrLf & " And europrelievi <> 0 And Not europrelievi Is null"
                    sql += vbCrLf & " order by europrelievi desc "
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd13.EOF Then
                        rrcd13.MoveFirst()
                        ' Diff is added as is: 0.03 on a 40.00 withdrawal gives 40.03.
                        rrcd13!europrelievi += Diff
                        Cn_rrcd1Update(rrcd13)
                    End If
                End If
                rrcd13.Close()
            End If
            On Error Resume Next
            PP += P
            ' PP wraps back to one step if rounding pushes it past 10000, keeping the value within
            ' the range that the bar is fed.
            If PP > 10000 Then PP = P
            CambiApplicaEsercizioAperto.ProgressBar1.Value = CInt(PP)
            rs.MoveNext()
        Loop
        rs.Close()

        ' This runs after all balancing, so AvereRendiconto receives the corrected euro amounts.
        ' The Like 'euro' pattern has no wildcards, so it matches Isovaluta exactly, subject to
        ' the database collation. The not-equal test skips rows where either column is NULL.
        sql = " Update " & NomeContabilità & "  Set AvereRendiconto = EuroPrelievi where Isovaluta Like 'euro' and not AvereRendiconto = EuroPrelievi "
        sql += vbCrLf & " AND datatransazione   > " & StringaData(F_DataBilancio)
        sql += vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' Same copy for the debit side. Like the previous step, it is limited to F_DataBilancio
        ' and unlocked report rows.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
        sql += vbCrLf & " AND datatransazione   > " & StringaData(F_DataBilancio)
        sql += vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)
        ' cn1 is closed only after rs, which was read through it, has been closed.
        cn1.Close()
    End Sub

End Module
