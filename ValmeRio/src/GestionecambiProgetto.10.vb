' Reconciles the double-entry ledger table named by NomeContabilità so that each transaction,
' identified by NumeroTransazione plus IdSede, balances both in its euro amounts and in its
' Dare/Avere rendiconto columns. It first gives rows with a deposit or withdrawal but no
' rendiconto amount a token 0.01. Next it moves any remaining rendiconto imbalance onto one chosen
' row, using a chain of fallback UPDATEs. It then walks the groups whose euro totals do not net to
' zero and adds the difference to their largest deposit or withdrawal row. Finally it copies euro
' amounts into the rendiconto columns of euro-currency rows, updating a form's progress bar along
' the way.
Imports ADODB
Partial Module GestionecambiProgetto

    ''' <summary>
    ''' C_Sede, C_Progetto and C_Valuta narrow the rows touched, and Option5 picks DataReport
    ''' instead of datatransazione for the date range. N_RegArr with C_sedR limits the euro pass to
    ''' one transaction at one seat. The procedure relies on module-level state it does not declare:
    ''' cn, sql, TblOutput, P, PP, rrcd13, S_Unione and Stringa_Unione.
    ''' </summary>
    Public Sub ControllaQuadratura(ByVal DataInizio As Date, ByVal DataFine As Date, ByVal C_Sede As Double, ByVal C_Progetto As Double, ByVal C_Valuta As Double, ByVal Option5 As Boolean, ByVal N_RegArr As Double, ByVal C_sedR As Double)
        ' Falls back to the Partitadoppia table when IsNothing.IsNt flags the ledger name, so
        ' every statement below has a table to name.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        ' A transaction number given without its seat makes the procedure return before any
        ' update, because the later single-transaction filter needs both values together.
        If IsNothing.IsNt(C_sedR) And IsNothing.IsNt(N_RegArr) = False Then Exit Sub
        ' Seeds a 0.01 Dare amount on deposit rows that have no rendiconto amount on either side.
        ' The balancing UPDATEs below only pick rows with DareRendiconto > 0 or AvereRendiconto >
        ' 0, so rows left at zero could never receive a correction.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = .01 where (DareRendiconto = 0 and importodepositi > 0 and not AvereRendiconto > 0) "
        ' Stringa_Unione is appended inside the same parentheses as the project test, so whatever
        ' it adds stays grouped with that condition rather than with the whole WHERE.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        ' The seat filter uses idsedecompetenza, whereas the balancing groups below are keyed on
        ' IdSede, so the two columns are not interchangeable when editing these filters.
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)


        ' Mirror of the seeding step for withdrawal rows: they get a 0.01 Avere amount when both
        ' rendiconto sides are empty.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = .01 where (AvereRendiconto = 0 and importoPrelievi > 0 and not DareRendiconto > 0) "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If


        cn.Execute(SQL)
        ' First Dare-side balancing pass. It targets transactions whose euro amounts already net
        ' to zero but whose rendiconto Dare total is below the Avere total. The gap is added to
        ' one Dare row, chosen from accounts whose IdMastro is 4.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " DareRendiconto = DareRendiconto "
        ' The amount added is the transaction's whole shortfall. For example, Dare 100.00 against
        ' Avere 100.05 gives Sum(Avere-Dare) = 0.05, so the chosen row goes from 100.00 to 100.05.
        sql = sql & vbCrLf & " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        ' Only transactions whose EuroDepositi and EuroPrelievi already cancel out are touched, so
        ' this pass never covers a real euro imbalance; that is left to the loop further down.
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        ' A negative Sum(Dare-Avere) means the Dare side is short; a balanced transaction gives 0
        ' and is skipped.
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And DareRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        ' The target is the single pure-Dare row (AvereRendiconto = 0) with the largest
        ' DareRendiconto among accounts in the given IdMastro. Only the outer row whose
        ' IdTransazione equals it is updated.
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=4"
        sql = sql & vbCrLf & " And AvereRendiconto =0"
        sql = sql & vbCrLf & " And DareRendiconto >0"
        sql = sql & vbCrLf & " ORDER BY DareRendiconto DESC"
        sql = sql & vbCrLf & " )"
        ' The project and seat filters restrict only the row being updated. The correlated sums
        ' still span every row of the transaction, whatever its project or seat of competence.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)
        ' Same pass with IdMastro 3. It only affects transactions the IdMastro 4 pass could not
        ' fix, because a fixed transaction no longer has a negative Dare-Avere sum.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " DareRendiconto = DareRendiconto "
        sql = sql & vbCrLf & " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And DareRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=3"
        sql = sql & vbCrLf & " And AvereRendiconto =0"
        sql = sql & vbCrLf & " And DareRendiconto >0"
        sql = sql & vbCrLf & " ORDER BY DareRendiconto DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)
        ' Same pass with IdMastro 2, for transactions that still have no eligible row in IdMastro
        ' 4 or 3.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " DareRendiconto = DareRendiconto "
        sql = sql & vbCrLf & " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And DareRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=2"
        sql = sql & vbCrLf & " And AvereRendiconto =0"
        sql = sql & vbCrLf & " And DareRendiconto >0"
        sql = sql & vbCrLf & " ORDER BY DareRendiconto DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)


        ' Last Dare-side fallback: the join to Conti is dropped, so the largest pure-Dare row of
        ' any account receives the shortfall.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " DareRendiconto = DareRendiconto "
        sql = sql & vbCrLf & " + (SELECT Sum(AvereRendiconto-DareRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) < 0"
        sql = sql & vbCrLf & " And DareRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And AvereRendiconto =0"
        sql = sql & vbCrLf & " And DareRendiconto >0"
        sql = sql & vbCrLf & " ORDER BY DareRendiconto DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)
        ' Avere-side mirror for transactions where Dare exceeds Avere. The excess Sum(Dare-Avere)
        ' is added to the largest pure-Avere row, first among IdMastro 1 accounts. For example,
        ' Dare 50.02 against Avere 50.00 adds 0.02 to that Avere row.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " AvereRendiconto = AvereRendiconto "
        sql = sql & vbCrLf & " + (SELECT Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql = sql & vbCrLf & " And AvereRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=1"
        sql = sql & vbCrLf & " And AvereRendiconto >0"
        sql = sql & vbCrLf & " And DareRendiconto =0"
        sql = sql & vbCrLf & " ORDER By AvereRendiconto DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)
        ' Avere-side pass with IdMastro 2, reached only by transactions still showing a positive
        ' Dare-Avere sum.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " AvereRendiconto = AvereRendiconto "
        sql = sql & vbCrLf & " + (SELECT Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql = sql & vbCrLf & " And AvereRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " INNER JOIN Conti C2 On C2.IdConto= p2.idconto"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And C2.IdMastro=2"
        sql = sql & vbCrLf & " And AvereRendiconto >0"
        sql = sql & vbCrLf & " And DareRendiconto =0"
        sql = sql & vbCrLf & " ORDER By AvereRendiconto DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)
        ' Final Avere-side fallback with no account restriction, taking the largest pure-Avere row
        ' of any account.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET"
        sql = sql & vbCrLf & " AvereRendiconto = AvereRendiconto "
        sql = sql & vbCrLf & " + (SELECT Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede= " & NomeContabilità & ".IdSede)"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (Select Sum(EuroDepositi-EuroPrelievi) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede)  = 0"
        sql = sql & vbCrLf & " And  "
        sql = sql & vbCrLf & " (Select Sum(DareRendiconto-AvereRendiconto) FROM " & NomeContabilità & " P1"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And IdSede= " & NomeContabilità & ".IdSede) > 0"
        sql = sql & vbCrLf & " And AvereRendiconto > 0"
        sql = sql & vbCrLf & " And IdTransazione = "
        sql = sql & vbCrLf & " (Select TOP 1 IdTransazione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " p2"
        sql = sql & vbCrLf & " WHERE NumeroTransazione=" & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " And P2.IdSede= " & NomeContabilità & ".IdSede"
        sql = sql & vbCrLf & " And AvereRendiconto >0"
        sql = sql & vbCrLf & " And DareRendiconto =0"
        sql = sql & vbCrLf & " ORDER By AvereRendiconto DESC"
        sql = sql & vbCrLf & " )"
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(SQL)
        ' Holds one row per unbalanced transaction and seat; it is read through cn, while the row
        ' edits go through cnLocale.
        Dim rs As Recordset
        rs = New Recordset
        ' A separate connection to Nome_Db on ConnServer carries the row-level euro edits and the
        ' closing UPDATEs. These therefore run apart from the shared cn connection.
        Dim cnLocale As ADODB.Connection
        cnLocale = New ADODB.Connection
        cnLocale.Open(ConnServer & "Database=" & Nome_Db)
        ' Builds the list of groups whose euro deposits minus withdrawals do not net to zero, with
        ' the net amount returned as differenza.
        TblOutput = "SELECT "
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) as differenza,"
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        TblOutput = TblOutput & " FROM " & NomeContabilità & " "
        TblOutput = TblOutput & " where "
        ' The date range is applied only when both dates are set; with one date missing, no range
        ' limit is added.
        If IsNothing.IsNt(DataInizio) = False And IsNothing.IsNt(DataFine) = False Then
            TblOutput = TblOutput & " ( "
            If Option5 = True Then
                TblOutput = TblOutput & "DataReport "
            Else
                TblOutput = TblOutput & "datatransazione "
            End If
            TblOutput = TblOutput & " between "
            TblOutput = TblOutput & StringaData(DataInizio)
            TblOutput = TblOutput & " AND "
            TblOutput = TblOutput & StringaData(DataFine)
            TblOutput = TblOutput & ") and "
        End If
        TblOutput = TblOutput & " ("
        ' Always excludes transactions on or before the F_DataEsercizio date, whether or not a
        ' range was given.
        TblOutput = TblOutput & " DataTransazione " & " > " & StringaData(F_DataEsercizio())
        TblOutput = TblOutput & " ) "

        If IsNothing.IsNt(C_Progetto) = False Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                TblOutput = TblOutput & Stringa_Unione
            End If
            TblOutput = TblOutput & ")"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( idsedecompetenza = " & C_Sede
            TblOutput = TblOutput & ")"
        End If
        ' The currency filter appears only in this query; none of the UPDATEs in this procedure
        ' filter on idValuta.
        If IsNothing.IsNt(C_Valuta) = False Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( idValuta = " & C_Valuta
            TblOutput = TblOutput & ")"
        End If
        ' Rows flagged Definito or Correzione are left out of the sums, with NULL treated the same
        ' as 0.
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " ( Definito = 0 OR Definito IS NULL)"
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " ( Correzione = 0 OR Correzione IS NULL)"

        TblOutput = TblOutput & " group BY "
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        ' Keeps only groups whose net is nonzero in either direction; balanced groups never reach
        ' the loop.
        TblOutput = TblOutput & " having ("
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) > 0 "
        TblOutput = TblOutput & " or "
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) < 0 "
        TblOutput = TblOutput & ")"

        ' Because these are the grouping columns, placing the single-transaction test in HAVING
        ' gives the same result as filtering rows first.
        If IsNothing.IsNt(N_RegArr) = False And IsNothing.IsNt(C_sedR) = False Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( numerotransazione = " & N_RegArr
            TblOutput = TblOutput & " and idsede = " & C_sedR
            TblOutput = TblOutput & ")"
        End If
        TblOutput = TblOutput & " ORDER BY "
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        ' A keyset cursor is opened so RecordCount can be read before the rows are walked.
        rs.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' P becomes the progress increment per group on a 0–10000 scale; PP is the running
        ' position.
        P = 0.0#
        PP = 0.0#
        ' Moving to the last row before reading RecordCount makes the count cover every row, and
        ' MoveFirst rewinds for the loop. For example, 40 groups give P = 250.
        If rs.EOF = False Then
            rs.MoveLast()
            P = rs.RecordCount
            P = 10000.0# / P
            rs.MoveFirst()
        End If
        ' The forms are tested in this fixed order and only the first loaded one gets visible
        ' bars. When Gestione_BudgetTabUn is loaded, the first branch matches and no bar is made
        ' visible.
        If TreatForms.IsLd("Gestione_BudgetTabUn") Then
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("cambi_applica") Then
            ' The cambi forms use a step 100 times larger, so 40 groups give 25000 per row instead
            ' of 250.
            Cambi_applica.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
            Cambi_ApplicaInforEuro.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Cambi_ApplicaMediaInforEuro") Then
            Cambi_ApplicaMediaInforEuro.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Cambi_ApplicaUic") Then
            Cambi_ApplicaUic.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
            CambiApplicaInforEuroSedi.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
            CambiApplicaInforEuroStati.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaUicSedi") Then
            CambiApplicaUicSedi.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaUicStati") Then
            CambiApplicaUicStati.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If
        Dim numerotransazione As Long
        Dim idsede As Long
        Dim differenza As Decimal

        differenza = 0
        ' With no unbalanced group, the loop is skipped and the closing euro UPDATEs still run.
        If rs.EOF Then GoTo Uscita
        Do Until rs.EOF
            numerotransazione = rs.Fields("numerotransazione").Value
            idsede = rs.Fields("idsede").Value
            differenza = rs.Fields("Differenza").Value

            ' Groups whose differenza IsNothing.IsNt flags are skipped, with no row edited.
            If IsNothing.IsNt(differenza) = False Then

                sql = "select idtransazione, "
                ' A negative net means withdrawals exceed deposits, so the deposit side is raised.
                ' For example, differenza -0.03 turns the largest deposit of 500.00 into 500.03,
                ' and the group then nets to zero.
                If differenza < 0 Then
                    sql = sql & vbCrLf & " eurodepositi"
                    sql = sql & vbCrLf & " from " & NomeContabilità
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & numerotransazione
                    sql = sql & vbCrLf & " and idsede = " & idsede

                    sql = sql & vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "

                    sql = sql & vbCrLf & " order by eurodepositi desc"
                    ' rrcd13 is shared module state; it is opened and closed once per group, so it
                    ' must be closed before the next iteration opens it again.
                    rrcd13.Open(SQL, cnLocale, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd13.EOF = False Then
                        rrcd13.MoveFirst()
                        ' Multiplying by -1 turns the negative gap into a positive increase of the
                        ' deposit.
                        rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + (differenza * -1)
                        rrcd13.Update()
                    End If
                Else
                    ' A positive net means deposits exceed withdrawals, so the largest withdrawal
                    ' row absorbs it. For example, differenza 0.02 turns 300.00 into 300.02.
                    sql = sql & vbCrLf & " EuroPrelievi"
                    sql = sql & vbCrLf & " from " & NomeContabilità
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & numerotransazione
                    sql = sql & vbCrLf & " and idsede = " & idsede

                    ' Unlike the deposit branch, this accepts any nonzero withdrawal, and the
                    ' descending order still puts the largest value first.
                    sql = sql & vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                    sql = sql & vbCrLf & " order by europrelievi desc "
                    ' The handler is set only in this branch and stays active until the On Error
                    ' Resume Next further down replaces it.
                    On Error GoTo Errore
                    rrcd13.Open(SQL, cnLocale, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' When the group has no usable withdrawal row, nothing is changed and the
                    ' group stays unbalanced.
                    If rrcd13.EOF = False Then
                        rrcd13.MoveFirst()
                        rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + differenza
                        rrcd13.Update()
                    End If
                End If
                rrcd13.Close()
            End If
            ' Errors of the progress bar updates below are skipped; normal error handling returns
            ' before MoveNext.
            On Error Resume Next
            ' PP advances by one step per group; if it passes 10000, it restarts from one step
            ' instead of overflowing the bar.
            PP = PP + P
            If PP > 10000.0# Then
                PP = P
            End If
            ' Same form order as when the bars were made visible, so the bar updated is the one
            ' shown.
            If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("cambi_applica") Then
                Cambi_applica.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
                Cambi_ApplicaInforEuro.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Cambi_ApplicaMediaInforEuro") Then
                Cambi_ApplicaMediaInforEuro.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Cambi_ApplicaUic") Then
                Cambi_ApplicaUic.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
                CambiApplicaInforEuroSedi.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
                CambiApplicaInforEuroStati.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("CambiApplicaUicSedi") Then
                CambiApplicaUicSedi.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("CambiApplicaUicStati") Then
                CambiApplicaUicStati.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If
            ' Clears the handler so a failing MoveNext raises normally instead of being skipped.
            On Error GoTo 0
            rs.MoveNext()
        Loop
' Reached both after the loop and directly when no group needed a fix.
Uscita:
        rs.Close()
        ' For euro-currency rows dated after F_DataBilancio, the Avere rendiconto is overwritten
        ' with the euro withdrawal amount. This runs after the loop, so the adjustments just made
        ' to EuroPrelievi are carried over.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' and not AvereRendiconto = EuroPrelievi "
        sql = sql & vbCrLf & " and"
        ' This cutoff uses F_DataBilancio, while the group query above used F_DataEsercizio.
        sql = sql & vbCrLf & " ( datatransazione " & vbCrLf & " > " & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & ") "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        ' Runs on cnLocale and filters only by project, with no seat filter. Rows where either
        ' value is NULL fail the inequality test and are left unchanged.
        cnLocale.Execute(SQL)
        ' Same synchronisation on the deposit side: DareRendiconto takes the EuroDepositi value,
        ' including any correction made in the loop.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ( datatransazione " & vbCrLf & " > " & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & ") "
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
        End If
        cnLocale.Execute(SQL)
        ' The local connection is closed only on this normal path; the error handler continues
        ' with Resume Next rather than leaving the procedure.
        cnLocale.Close()
        Exit Sub
' Reached only through On Error GoTo Errore. It shows the error text and resumes at the statement
' after the one that failed.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
