' Brings the euro-converted amounts of a double-entry ledger table back into balance, transaction
' by transaction, after currency conversion. ControllaArrotondamento runs a fixed sequence of SQL
' statements on the shared connection cn. First it gives a 0.01 euro value to rows whose original
' amount is positive but converted to zero, and it rounds all four amount columns to cents. Next
' it moves each transaction's euro difference onto one chosen row, preferring accounts by their
' IdMastro group. A recordset pass then corrects any remaining euro difference within a date
' window while advancing a progress bar, and a last pair of updates copies euro amounts into the
' rendiconto columns of euro rows. Each step relies on the earlier ones, so the order must be
' kept, and every bulk update plus the window query can be limited to one project.
Partial Module GestionecambiProgetto
    ''' <summary>
    ''' DataInizio and DataFine only bound the recordset pass near the end, and Option5 only chooses
    ''' which date column that window tests. C_Progetto restricts the bulk statements to one
    ''' project. All four arguments are passed ByRef but none is assigned here, so callers see them
    ''' unchanged.
    ''' </summary>
    Public Sub ControllaArrotondamento(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef Option5 As Boolean)

        Dim rs As ADODB.Recordset
        Dim Differenza As Decimal
        Dim NumTransazione As Integer
        Dim Idsede As Integer
        Dim DataNoAnni As String
        ' Every statement builds the table name from NomeContabilità by concatenation. The default
        ' "Partitadoppia" is written back to that shared variable, so code that runs after this
        ' call sees it as well.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        ' Gives 0.01 to a euro deposit that is 0 while the original deposit is positive and the
        ' row has no euro withdrawal, for example a tiny foreign amount that converted to 0.00.
        ' The row then passes the EuroDepositi > 0 tests that the balancing steps below use to
        ' pick rows. This cutoff date comes from F_DataBilancio(), while the rounding and
        ' balancing steps below compare against Id_DataBilancio.
        sql = " Update " & NomeContabilità & "  set Eurodepositi = .01 where (eurodepositi = 0 and importodepositi > 0 and not EuroPrelievi > 0) "
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ( datatransazione "
        sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & ") "
        ' The project test is added only when IsNothing.IsNt reports C_Progetto as present. When
        ' S_Unione is set, Stringa_Unione is appended inside the same parentheses before they
        ' close, so its text is grouped with the project condition. The same pattern is repeated
        ' after every bulk statement below.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Mirror of the step above for the withdrawal side. The "not EuroDepositi > 0" guard keeps
        ' a row from getting 0.01 on both sides, and a row seeded by the previous statement
        ' already fails this guard.
        sql = " Update " & NomeContabilità & "  set EuroPrelievi = .01 where (euroPrelievi = 0 and importoPrelievi > 0 and not EuroDepositi > 0) "
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ( datatransazione "
        sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & ") "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        'VARI CONTROLLI PER ARROTONDAMENTI SULLE CIFRE DI COMODO
        sql = "update " & NomeContabilità & " Set Eurodepositi = Round(Eurodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        ' Rounding must come before balancing. The balance tests compare sums exactly with zero,
        ' and after rounding every difference found is a whole number of cents.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If

        cn.Execute(sql)

        ' Each money column is rounded in its own statement, only for rows dated after
        ' Id_DataBilancio, so older rows keep their stored precision.
        sql = "update " & NomeContabilità & " Set EuroPrelievi = Round(EuroPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' The original-currency columns are rounded too, because the balancing statements require
        ' their per-transaction sum to be exactly 0. For example, deposits of 100.004 and
        ' withdrawals of 100.001 sum to 0.003 and would be skipped; after rounding, both are
        ' 100.00 and the sum is 0.
        sql = "update " & NomeContabilità & " Set Importodepositi = Round(Importodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set ImportoPrelievi = Round(ImportoPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)
        ' First deposit-side correction. A transaction (same NumeroTransazione and IdSede)
        ' qualifies when it is dated after Id_DataBilancio, balances exactly in original currency,
        ' and has euro deposits below euro withdrawals. The whole shortfall is then added to a
        ' single row's EuroDepositi. Example: euro deposits 99.98 and withdrawals 100.00 make the
        ' SET subquery return 0.02, and the chosen deposit rises by 0.02, so the transaction nets
        ' to zero.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroDepositi = EuroDepositi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And EuroDepositi > 0"
        ' The row that takes the correction is the one whose IdTransazione comes first among the
        ' transaction's pure deposit rows (EuroPrelievi = 0) on accounts with Conti.IdMastro = 4,
        ' largest EuroDepositi first. If the transaction has no such row, the subquery yields no
        ' value and nothing is updated in this statement.
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=4"
        sql = sql & vbCrLf & " And EuroPrelievi =0"
        sql = sql & vbCrLf & " And EuroDepositi >0"
        sql = sql & vbCrLf & " ORDER BY EuroDepositi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Same correction, but this time it prefers accounts with IdMastro = 3. The "< 0" test is
        ' evaluated again here, so a transaction already balanced by the previous statement no
        ' longer matches and is not corrected twice.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroDepositi = EuroDepositi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And EuroDepositi > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=3"
        sql = sql & vbCrLf & " And EuroPrelievi =0"
        sql = sql & vbCrLf & " And EuroDepositi >0"
        sql = sql & vbCrLf & " ORDER BY EuroDepositi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Third fallback, for accounts with IdMastro = 2. It only reaches transactions still short
        ' after the groups 4 and 3 steps.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroDepositi = EuroDepositi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And EuroDepositi > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=2"
        sql = sql & vbCrLf & " And EuroPrelievi =0"
        sql = sql & vbCrLf & " And EuroDepositi >0"
        sql = sql & vbCrLf & " ORDER BY EuroDepositi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Last fallback, with no Conti join, so the largest pure deposit row on any account takes
        ' the difference. A transaction that still matches here has no deposit row with
        ' EuroPrelievi = 0 and stays unbalanced for the later recordset pass.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroDepositi = EuroDepositi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroPrelievi-EuroDepositi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And EuroDepositi > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And EuroPrelievi =0"
        sql = sql & vbCrLf & " And EuroDepositi >0"
        sql = sql & vbCrLf & " ORDER BY EuroDepositi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        'FINE SISTEMAZIONE CIFRE DI COMODO

        sql = " UPDATE " & NomeContabilità
        ' Withdrawal-side cascade for the opposite case, where euro deposits exceed euro
        ' withdrawals on an original-currency-balanced transaction. The surplus is added to the
        ' largest pure withdrawal row, trying IdMastro = 1 first. Example: deposits 200.03 and
        ' withdrawals 200.00 give a subquery value of 0.03, and the chosen withdrawal becomes its
        ' old value plus 0.03.
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroPrelievi = EuroPrelievi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql = sql & vbCrLf & " And EuroPrelievi > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=1"
        sql = sql & vbCrLf & " And EuroPrelievi >0"
        sql = sql & vbCrLf & " And EuroDepositi =0"
        sql = sql & vbCrLf & " ORDER By EuroPrelievi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Same withdrawal correction for accounts with IdMastro = 2. Transactions balanced by the
        ' group 1 step no longer satisfy "> 0".
        sql = " UPDATE " & NomeContabilità
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroPrelievi = EuroPrelievi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql = sql & vbCrLf & " And EuroPrelievi > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=2"
        sql = sql & vbCrLf & " And EuroPrelievi >0"
        sql = sql & vbCrLf & " And EuroDepositi =0"
        sql = sql & vbCrLf & " ORDER By EuroPrelievi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Final withdrawal fallback on any account. Like the deposit fallback, a row qualifies
        ' only if its EuroDepositi is 0.
        sql = " UPDATE " & NomeContabilità
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " EuroPrelievi = EuroPrelievi "
        sql = sql & vbCrLf & " + (SELECT Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (Select Sum(ImportoDepositi-ImportoPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql = sql & vbCrLf & " And EuroPrelievi > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And EuroPrelievi >0"
        sql = sql & vbCrLf & " And EuroDepositi =0"
        sql = sql & vbCrLf & " ORDER By EuroPrelievi DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        '***************** SISTEMAZIONE DELLE TRANSAZIONI IN PARTITA DOPPIA CON EURO DIVERSI
        DataNoAnni = DataStartElaborazioneCambi()
        ' DataNoAnni is concatenated into the SQL as it stands, without StringaData, so it must
        ' already be in the date-literal form the database expects.
        rs = New ADODB.Recordset()
        ' Lists each transaction and sede whose euro deposits and withdrawals still differ. Only
        ' unfinalised rows count (definito 0 or NULL), within the DataInizio to DataFine window
        ' and after DataNoAnni. Unlike the cascade, this query does not require the
        ' original-currency amounts to balance, so it also catches transactions the earlier steps
        ' skipped.
        sql = "SELECT "
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        ' When Option5 is True, the window is tested on DataReport instead of datatransazione. The
        ' DataNoAnni cutoff is always applied to DataTransazione.
        If Option5 = True Then
            sql = sql & vbCrLf & "DataReport "
        Else
            sql = sql & vbCrLf & "datatransazione "
        End If
        sql = sql & vbCrLf & " between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & ") and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & DataNoAnni
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " And (definito= 0 Or definito Is null)"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        ' Groups whose sum is exactly zero are dropped, and so are groups with a NULL sum, because
        ' NULL fails both comparisons. Every row read in the loop therefore has a nonzero
        ' difference.
        sql = sql & vbCrLf & " having"
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) > 0 "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) < 0 "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        ' A keyset cursor is used so that RecordCount is reliable after MoveLast.
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        ' P is the progress step per group on a 0 to 10000 scale. For example, 400 groups give P =
        ' 25. When the result is empty, the division is skipped and P stays 0, so nothing is
        ' divided by zero.
        If rs.EOF = False Then
            rs.MoveLast()
            P = rs.RecordCount
            P = Math.Round(10000 / P, 6)
            rs.MoveFirst()
        End If
        ' Only the first form in this list that TreatForms.IsLd reports as loaded gets its bar
        ' shown. The two budget forms also show ProgressBar2, although the loop only ever sets
        ' ProgressBar1.
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Cambi_Applica") Then
            Cambi_applica.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiReportApplica") Then
            CambiReportApplica.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
            Cambi_ApplicaInforEuro.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuroFree") Then
            Cambi_ApplicaInforEuroFree.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaUIC") Then
            Cambi_ApplicaUic.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaUICFree") Then
            Cambi_ApplicaUICFree.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
            CambiApplicaInforEuroSedi.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
            CambiApplicaInforEuroStati.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaUICSedi") Then
            CambiApplicaUicSedi.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaUICStati") Then
            CambiApplicaUicStati.ProgressBar1.Visible = True
        End If
        Differenza = 0
        If rs.EOF Then
        Else
            ' Each iteration fixes one transaction and sede group by pushing its whole euro
            ' difference onto a single row.
            Do Until rs.EOF
                NumTransazione = rs.Fields("numerotransazione").Value
                Idsede = rs.Fields("idsede").Value
                Differenza = rs.Fields("Differenza").Value
                ' With the HAVING clause above, Differenza is strictly negative or strictly
                ' positive here. The two branches below cover those two signs.
                If IsNothing.IsNt(Differenza) = False Then

                    sql = "select idtransazione, "
                    ' A negative difference means euro withdrawals exceed deposits. The amount is
                    ' added to the largest positive deposit row. Example: a Differenza of -0.03
                    ' adds 0.03 to that row, and the group's sum becomes 0.
                    If Differenza < 0 Then
                        sql = sql & vbCrLf & " eurodepositi"
                        sql = sql & vbCrLf & " from " & NomeContabilità
                        sql = sql & vbCrLf & " where "
                        ' These row lookups match only NumeroTransazione and idsede, with no date
                        ' or project condition. The correction can therefore land on any row of
                        ' the group.
                        sql = sql & vbCrLf & " NumeroTransazione = " & NumTransazione
                        sql = sql & vbCrLf & " and idsede = " & Idsede
                        sql = sql & vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                        sql = sql & vbCrLf & " order by eurodepositi desc"

                        ' rrcd13 is a recordset shared outside this method. It is reopened for
                        ' every group, so it must be closed at the end of each iteration before
                        ' the next Open.
                        rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + Differenza * (-1)
                            ' The changed field is written back through Cn_rrcd1Update. If no row
                            ' matches, the group is left unchanged.
                            Cn_rrcd1Update(rrcd13)
                        End If

                    Else

                        'QUESTO IF NON SERVE CI SONO SOLO DUE SEDI CHE SENNO I DATI 
                        'NON AVREBBERO SENSO
                        sql = sql & vbCrLf & " EuroPrelievi"
                        sql = sql & vbCrLf & " from " & NomeContabilità
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " NumeroTransazione = " & NumTransazione
                        sql = sql & vbCrLf & " and idsede = " & Idsede
                        ' A positive difference means euro deposits exceed withdrawals, so it is
                        ' added to the first nonzero withdrawal in descending order. Example: a
                        ' Differenza of 0.02 raises that withdrawal by 0.02, which balances the
                        ' group.
                        sql = sql & vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                        sql = sql & vbCrLf & " order by europrelievi desc "
                        rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If rrcd13.EOF = False Then
                            rrcd13.MoveFirst()
                            rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + Differenza
                            Cn_rrcd1Update(rrcd13)
                        End If

                    End If
                    ' Reached for every group that passed the IsNt check, whichever branch ran, so
                    ' rrcd13 is always closed before the next iteration reopens it.
                    rrcd13.Close()

                End If

                ' This covers only the progress bar updates below, and normal error handling
                ' returns before MoveNext. Errors from those updates are skipped rather than
                ' raised.
                On Error Resume Next
                ' PP accumulates P per group. Because P is rounded up to six decimals, it can
                ' overshoot: with 7 groups P is 1428.571429, and 7 steps give 10000.000003. The
                ' reset to P keeps the value within the bar's range.
                PP = PP + P
                If PP > 10000 Then
                    PP = P
                End If
                ' The value goes to the same form whose bar was made visible before the loop,
                ' since the list is checked in the same order.
                If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_Applica") Then
                    Cambi_applica.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiReportApplica") Then
                    CambiReportApplica.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
                    Cambi_ApplicaInforEuro.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuroFree") Then
                    Cambi_ApplicaInforEuroFree.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaUIC") Then
                    Cambi_ApplicaUic.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaUICFree") Then
                    Cambi_ApplicaUICFree.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
                    CambiApplicaInforEuroSedi.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
                    CambiApplicaInforEuroStati.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaUICSedi") Then
                    CambiApplicaUicSedi.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaUICStati") Then
                    CambiApplicaUicStati.ProgressBar1.Value = PP
                End If
                On Error GoTo 0
                ' The cursor advances after error handling is restored, so an error on the cursor
                ' itself is not suppressed.
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        ' For rows whose Isovaluta matches 'euro', the credit rendiconto column takes the final
        ' EuroPrelievi. There is no date filter here, and rows where either value is NULL fail the
        ' inequality test and are left as they are.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' "
        sql = sql & "and not AvereRendiconto = EuroPrelievi "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

        ' Debit counterpart: DareRendiconto takes EuroDepositi on euro rows. It runs after all the
        ' balancing steps, so it copies the corrected amounts.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' "
        sql = sql & "and not DareRendiconto = EuroDepositi "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"

        End If

        cn.Execute(sql)

    End Sub
End Module
