' Finds contacts whose scheduled balance no longer matches the double-entry ledger and rebuilds
' their schedules from scratch. Orphaned supplier-debt and customer-credit rows are purged first.
' A per-workstation work table named ErrScad plus NomePc is then filled with the mismatching
' suppliers, customers, or both, as Cosa selects. Each listed contact has its schedule, instalment
' and closed-schedule rows deleted and regenerated through CaricaDebitiScad or CaricaCreditiScad,
' chosen by F_TipoAnagraficaDebito. Finally the work table is dropped and NULL amounts and lock
' flags in the schedule tables are set to zero, using the module-level sql, cn, NomePc and
' Id_Fornitore.
Imports System.Data.OleDb

Partial Module CalcolaScadenze


    ''' <summary>
    ''' Cosa 0 checks suppliers and customers, 1 only suppliers and 2 only customers. Any other
    ''' value skips both checks, so only the purges, the empty work table and the final NULL
    ''' normalisation run.
    ''' </summary>
    Public Sub RicostruisciScadenziariErrati(ByVal Cosa As Integer)
        ' Removes supplier debts whose supplier is absent from CercaStatoBadge. No error handler
        ' is active yet, so a failure here ends the Sub and reaches the caller.
        sql = "delete from FornitoriDebiti  "
        sql = sql & vbCrLf & " WHERE NOT Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "               WHERE (C2.IdContatto = FornitoriDebiti.IdFornitore)"
        sql = sql & vbCrLf & "             )"
        cn.Execute(sql)
        ' Same purge for customer credits, whose contact id is also kept in a column named
        ' IdFornitore.
        sql = "delete from clienticrediti  "
        sql = sql & vbCrLf & " WHERE NOT Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "               WHERE (C2.IdContatto = clienticrediti.IdFornitore)"
        sql = sql & vbCrLf & "             )"
        cn.Execute(sql)

        ' The work table may not exist from an earlier run, so the drop's error is ignored. The
        ' handler is switched back to Gest_Err right after, so later failures are logged.
        On Error Resume Next

        sql = "Drop TABLE ErrScad" & NomePc
        cn.Execute(sql)
        On Error GoTo Gest_Err
        ' The name carries NomePc, so each workstation works in its own table and concurrent runs
        ' do not mix their rows.
        sql = "Create TABLE ErrScad" & NomePc & "("
        sql = sql & vbCrLf & " IdNum  int   IDENTITY(1,1) NOT NULL "
        sql = sql & vbCrLf & " , IDFornitore  int   NULL"
        sql = sql & vbCrLf & " , IDSede  int   NULL"
        sql = sql & vbCrLf & " , SaldoContabile decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , Saldo  decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , Scadenze  decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , Pagamenti decimal(18, 2) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Supplier check. Saldo is schedules minus paid instalments, with paid taken as zero when
        ' the contact has none. Pagamenti is the paid sum or 0, and SaldoContabile is withdrawals
        ' minus deposits on the ledger.
        If Cosa = 0 Or Cosa = 1 Then

            sql = "INSERT INTO ErrScad" & NomePc & "("
            sql = sql & vbCrLf & "  IDFornitore "
            sql = sql & vbCrLf & " , IDSede  "

            sql = sql & vbCrLf & " , SaldoContabile "
            sql = sql & vbCrLf & " , Saldo "

            sql = sql & vbCrLf & " , Scadenze  "
            sql = sql & vbCrLf & " , Pagamenti "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " SELECT  "
            sql = sql & vbCrLf & "  C.idcontatto"
            sql = sql & vbCrLf & " , C.IdSede"

            sql = sql & vbCrLf & " , (SELECT     SUM(EUROPRELIEVI-EURODEPOSITI) AS Expr1"
            sql = sql & vbCrLf & "                FROM   PartitaDoppia As PD"
            sql = sql & vbCrLf & "                Where (idcontatto = C.idcontatto)) as SaldoContabile"


            sql = sql & vbCrLf & " ,CASE WHEN  (SELECT     SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM   fornitoriratepagamenti AS P"
            sql = sql & vbCrLf & "                Where (IdFornitore = C.idcontatto) )"
            sql = sql & vbCrLf & "  IS NULL THEN SUM(D.ImportoPagamento)"
            sql = sql & vbCrLf & "  ELSE (SUM(D.ImportoPagamento)- (SELECT     SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM   fornitoriratepagamenti AS P"
            sql = sql & vbCrLf & "                Where (IdFornitore = C.idcontatto) )) END  as Saldo"

            sql = sql & vbCrLf & " ,SUM(D.ImportoPagamento) AS Scadenze"
            sql = sql & vbCrLf & " ,CASE WHEN   (SELECT     SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM   fornitoriratepagamenti AS P"
            sql = sql & vbCrLf & "                Where (IdFornitore = C.idcontatto)) "
            sql = sql & vbCrLf & "  IS NULL THEN 0 "
            sql = sql & vbCrLf & "  ELSE (SELECT     SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM   fornitoriratepagamenti AS P"
            sql = sql & vbCrLf & "                Where (IdFornitore = C.idcontatto)  ) END as Pagamenti"
            sql = sql & vbCrLf & " "
            ' The left join keeps contacts that only have paid instalments. For them
            ' SUM(D.ImportoPagamento) is NULL, so Saldo and Scadenze are NULL too.
            sql = sql & vbCrLf & "  FROM contatti C "
            sql = sql & vbCrLf & "  left join fornitoripagamenti D  ON C.IdContatto = D.IDFornitore"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "        (( EXISTS"
            sql = sql & vbCrLf & "               (SELECT     idfornitore AS Expr1"
            sql = sql & vbCrLf & "               FROM   fornitoriratepagamenti AS P"
            sql = sql & vbCrLf & "               Where (IdFornitore = C.idcontatto)"
            sql = sql & vbCrLf & "               ))"
            sql = sql & vbCrLf & "  OR      ( EXISTS"
            sql = sql & vbCrLf & "               (SELECT     idfornitore AS Expr1"
            sql = sql & vbCrLf & "               FROM   fornitoripagamenti AS P"
            sql = sql & vbCrLf & "               Where  (IdFornitore = C.idcontatto)"
            sql = sql & vbCrLf & "               ))"
            sql = sql & vbCrLf & "             )"
            sql = sql & vbCrLf & "  GROUP BY "
            sql = sql & vbCrLf & "  C.idcontatto "
            sql = sql & vbCrLf & " , C.IdSede"

            sql = sql & vbCrLf & "  having "

            ' The HAVING repeats the select's sums, with ISNULL only on the paid sum. When a contact
            ' has no ledger rows or no schedules, the difference is NULL and the contact is not
            ' inserted. Example: ledger 1000, schedules 1200, paid 200 gives 1000 - (1200 - 200) =
            ' 0, so it is not flagged.
            sql = sql & vbCrLf & "  (SELECT     SUM(EUROPRELIEVI-EURODEPOSITI) AS Expr1"
            sql = sql & vbCrLf & "                FROM   PartitaDoppia As PD"
            sql = sql & vbCrLf & "                Where (idcontatto = C.idcontatto) "

            sql = sql & vbCrLf & "                ) -"

            sql = sql & vbCrLf & "  (SUM(D.ImportoPagamento)-"
            sql = sql & vbCrLf & "  ISNULL((SELECT     SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM   fornitoriratepagamenti AS P"

            sql = sql & vbCrLf & "                Where (IdFornitore = C.idcontatto) "

            sql = sql & vbCrLf & "                ),0)) <>0"
            cn.Execute(sql)


        End If

        ' Customer check, built like the supplier one but on ClientiIncassi and
        ' ClientiRateIncassi, with the ledger sign reversed to deposits minus withdrawals. Only
        ' contacts with at least one ClientiCrediti row are considered.
        If Cosa = 0 Or Cosa = 2 Then
            sql = "INSERT INTO ErrScad" & NomePc & "("
            sql = sql & vbCrLf & "  IDFornitore "
            sql = sql & vbCrLf & " , IDSede  "

            sql = sql & vbCrLf & " , SaldoContabile "
            sql = sql & vbCrLf & " , Saldo "

            sql = sql & vbCrLf & " , Scadenze  "
            sql = sql & vbCrLf & " , Pagamenti "
            sql = sql & vbCrLf & ")"


            sql = sql & vbCrLf & " SELECT  "
            sql = sql & vbCrLf & " C.IdContatto"
            sql = sql & vbCrLf & " , C.IdSede"

            sql = sql & vbCrLf & " ,(SELECT SUM(EuroDepositi - EuroPrelievi) AS Expr1"
            sql = sql & vbCrLf & "                FROM  partitadoppia AS PD"
            sql = sql & vbCrLf & "                WHERE (IDContatto = C.IdContatto)) AS SaldoContabile"

            sql = sql & vbCrLf & " , CASE WHEN (SELECT SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM  ClientiRateIncassi AS P"

            sql = sql & vbCrLf & "                WHERE (IdFornitore = C.idcontatto)) IS NULL THEN SUM(D.ImportoPagamento) ELSE "

            sql = sql & vbCrLf & "             (SUM(D.ImportoPagamento) -(SELECT  SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM    ClientiRateIncassi AS P"

            sql = sql & vbCrLf & "                WHERE(IdFornitore = C.idcontatto))) END AS Saldo"


            sql = sql & vbCrLf & " , SUM(D.ImportoPagamento) AS Scadenze"
            sql = sql & vbCrLf & " , CASE WHEN (SELECT SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM     ClientiRateIncassi AS P"

            sql = sql & vbCrLf & "                WHERE (IdFornitore = C.idcontatto)) IS NULL "

            sql = sql & vbCrLf & " THEN 0 ELSE"
            sql = sql & vbCrLf & "              (SELECT SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "                FROM     ClientiRateIncassi AS P"

            sql = sql & vbCrLf & "                WHERE (IdFornitore = C.idcontatto)) END AS Pagamenti"

            sql = sql & vbCrLf & " FROM     contatti AS C "
            sql = sql & vbCrLf & " LEFT OUTER JOIN ClientiIncassi AS D ON C.IdContatto = D.IdFornitore"
            sql = sql & vbCrLf & " WHERE EXISTS"
            sql = sql & vbCrLf & "       (SELECT IDFornitore AS Expr1"
            sql = sql & vbCrLf & "         FROM     ClientiCrediti AS P"
            sql = sql & vbCrLf & "         WHERE (IDFornitore = C.IdContatto))"
            sql = sql & vbCrLf & " GROUP BY C.IdContatto, C.IdSede"
            ' As in the supplier check, a NULL ledger sum or NULL schedule sum makes the
            ' difference NULL and the contact is skipped. Example: deposits minus withdrawals 500,
            ' schedules 800, collected 200 gives 500 - (800 - 200) = -100, so the contact is
            ' inserted.
            sql = sql & vbCrLf & " HAVING "
            sql = sql & vbCrLf & " ((SELECT SUM(EuroDepositi - EuroPrelievi) AS Expr1"
            sql = sql & vbCrLf & "     FROM     partitadoppia AS PD"
            sql = sql & vbCrLf & "     WHERE (IDContatto = C.IdContatto)) "
            sql = sql & vbCrLf & " - (SUM(D.ImportoPagamento) "
            sql = sql & vbCrLf & " - ISNULL((SELECT SUM(ImportoPagato) AS Expr1"
            sql = sql & vbCrLf & "    FROM     ClientiRateIncassi AS P"
            sql = sql & vbCrLf & "    WHERE (IdFornitore = C.IdContatto)),0)) <> 0)"
            cn.Execute(sql)


        End If
        Dim Rs As ADODB.Recordset = New ADODB.Recordset
        ' Applies the same CercaStatoBadge filter to the work table, so only contacts present
        ' there are rebuilt.
        sql = "delete from ErrScad" & NomePc
        sql = sql & vbCrLf & " WHERE NOT Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "               WHERE (C2.IdContatto = ErrScad" & NomePc & ".IdFornitore)"
        sql = sql & vbCrLf & "             )"
        cn.Execute(sql)

        sql = "SELECT * FROM ErrScad" & NomePc
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With Resume Next in the handler, a failed Open leaves Rs closed. Checking State in the
        ' loop condition then skips the loop instead of reading a closed recordset.
        While Rs.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not Rs.EOF

            ' Id_Fornitore is module-level and is set back to 0 after the loop.
            Id_Fornitore = Rs.Fields("idFornitore").Value
            ' The contact's schedule rows are cleared in both the supplier and the customer
            ' tables, whichever side was flagged. The regeneration below therefore starts from
            ' nothing and no stale instalments or closed-schedule marks survive.
            EseguiSqlComm("delete from fornitoripagamenti where " & " idfornitore= " & Id_Fornitore)
            EseguiSqlComm("delete from fornitoridebiti  where " & "idfornitore= " & Id_Fornitore)
            EseguiSqlComm("delete from Clienticrediti where " & "idfornitore= " & Id_Fornitore)
            EseguiSqlComm("delete from clientiincassi where " & "idfornitore= " & Id_Fornitore)
            EseguiSqlComm("delete from FornitoriRatePagamenti where " & "idfornitore= " & Id_Fornitore)
            EseguiSqlComm("delete from ClientiRateIncassi where " & " idfornitore= " & Id_Fornitore)
            EseguiSqlComm("delete from ScadenziarioChiuso where " & " idcontatto= " & Id_Fornitore)


            ' The boolean from F_TipoAnagraficaDebito picks the side: True regenerates debts,
            ' False regenerates credits.
            Select Case F_TipoAnagraficaDebito(Id_Fornitore)
                Case True
                    CaricaDebitiScad(Id_Fornitore)
                Case False
                    CaricaCreditiScad(Id_Fornitore)

            End Select
            Rs.MoveNext()
        End While
        Rs.Close()
        Rs = Nothing
        ' Dropped only after the recordset is closed, since the cursor read its rows from this
        ' table.
        sql = "Drop TABLE ErrScad" & NomePc
        cn.Execute(sql)
        Id_Fornitore = 0
        ' These updates run on every row of both tables, not only on rebuilt contacts, so later
        ' sums and comparisons don't meet NULL amounts or lock flags.
        cn.Execute("update fornitoripagamenti set importopagato = 0 where importopagato is null")
        cn.Execute("update fornitoripagamenti set importopagatoVal = 0 where importopagatoVal is null")
        cn.Execute("update fornitoripagamenti set importopagamento = 0 where importopagamento is null")
        cn.Execute("update fornitoripagamenti set importopagamentoVal = 0 where importopagamentoVal is null")
        cn.Execute("Update fornitoripagamenti set Bloccata=0  where Bloccata IS NULL ")

        cn.Execute("update clientiincassi set importopagato = 0 where importopagato is null")
        cn.Execute("update clientiincassi set importopagamento = 0 where importopagamento is null")
        cn.Execute("Update ClientiIncassi set Bloccata=0  where Bloccata IS NULL")

        ' Keeps normal execution out of the handler below.
        Exit Sub
Gest_Err:
        ' Saves the SQL text last built into sql. Resume Next then continues at the statement
        ' after the one that failed, so a single error doesn't stop the rebuild.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub




End Module
