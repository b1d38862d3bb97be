' Builds reporting views on the database connection `cn` by concatenating SQL text and running it,
' with one view name per `NomePc` suffix. Every routine first drops its view with errors ignored,
' so a missing view does not stop it, and then recreates it. The `Stringa*` helpers supply the
' FROM/WHERE tail of each view. Most routines return at once when `Id_Progetto` fails the
' `IsNothing.IsNt` check. They share the module-level `sql` buffer and the `NomeContabilità`
' ledger table name. `CreaVistaContEl` builds a per-account view over `conti`, with totals that
' leave out opening and closing transactions.
Partial Module FunzioniBudget
    ''' <summary>
    ''' Recreates `VediLocoSal&lt;NomePc&gt;` as one row holding the period bounds and the
    ''' Dare-minus-Avere total, filtered by `StringaPagatoLocoSalSede` for the given sede.
    ''' </summary>
    Public Sub VediOneriPagatiLocoSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double)
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        ' A failed drop, for example when the view does not exist yet, is ignored so that the
        ' CREATE below can still run.
        On Error Resume Next
        sql = "drop view " & "VediLocoSal" & NomePc
        cn.Execute(sql)
        On Error GoTo Errore_
        ' The default is written into the shared variable, so later routines in this module also
        ' use `Partitadoppia` from then on.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        sql = " CREATE VIEW [VediLocoSal" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' The text returned by `StringaData` is placed directly in the SELECT, so both dates show
        ' up as constant columns on the single result row.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        ' The sum is taken as Dare minus Avere. For example, Dare 100 and Avere 30 give 70.00.
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaPagatoLocoSalSede(DataInizio, DataFine, C_Sede)
        cn.Execute(sql)
        Exit Sub
' This handler resumes without showing a message, so a failed CREATE leaves no view and gives no
' warning.
Errore_:
        Resume Next
    End Sub
    ''' <summary>
    ''' Recreates `VediLocoAltri&lt;NomePc&gt;` as the Avere-minus-Dare total over the rows chosen
    ''' by `StringaLocoAltri`, then removes whole transactions that touch an opening or closing
    ''' account.
    ''' </summary>
    Public Sub VediPagatoLocoAltri(ByRef DataInizio As Date, ByRef DataFine As Date)
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        On Error Resume Next
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        cn.Execute("Drop VIEW [VediLocoAltri" & NomePc & "]    ")
        On Error GoTo Errore_
        sql = " CREATE VIEW [VediLocoAltri" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        ' The sign is the reverse of the Loco views. Dare 100 and Avere 30 give -70.00 here.
        sql = sql & vbCrLf & " (cast(sum(AvereRendiconto -darerendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaLocoAltri(DataInizio, DataFine)
        'Vista eccez
        sql = sql & vbCrLf & " and (NOT EXISTS"
        ' The text from `StringaLocoAltri` must end inside an open WHERE condition and alias the
        ' ledger table as `P`, because this clause starts with `and` and correlates on
        ' `P.NumeroTransazione` and `P.idsede`.
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        ' A row is dropped when any line of the same transaction and sede posts to one of these
        ' three accounts, not only the line on that account itself.
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " )))  "
        cn.Execute(sql)
        Exit Sub
Errore_:
        ' The error text is shown and execution goes on past the failing statement, so the Sub
        ' still returns normally.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes to the same `VediLocoAltri&lt;NomePc&gt;` view as `VediPagatoLocoAltri`, so whichever
    ''' of the two runs last defines it. This variant adds no opening/closing exclusion of its own
    ''' and relies only on `StringaLocoAltriSede`.
    ''' </summary>
    Public Sub VediPagatoLocoAltriSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double)
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        On Error Resume Next
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        cn.Execute("Drop VIEW [VediLocoAltri" & NomePc & "]    ")
        On Error GoTo Errore_
        sql = " CREATE VIEW [VediLocoAltri" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " (cast(sum(AvereRendiconto -darerendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaLocoAltriSede(DataInizio, DataFine, C_Sede)
        cn.Execute(sql)
        Exit Sub
Errore_:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds two views in turn. `VediFornitoriPagatiLoco&lt;NomePc&gt;` uses the
    ''' `StringaPagatiLocoFornitori` tail and `VediExpLoco&lt;NomePc&gt;` uses the
    ''' `StringaLocoExpSal` tail, and both carry a single Dare-minus-Avere total with no date
    ''' columns.
    ''' </summary>
    Public Sub VediFornitoriPagatiLoco(ByRef DataInizio As Date, ByRef DataFine As Date)
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        ' Both old views are dropped before either is created, so a failure partway through can
        ' leave one view or neither.
        On Error Resume Next
        sql = "drop view " & "VediFornitoriPagatiLoco" & NomePc
        cn.Execute(sql)
        sql = "drop view " & "VediExpLoco" & NomePc
        cn.Execute(sql)
        On Error GoTo Errore_
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        sql = " CREATE VIEW [VediFornitoriPagatiLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaPagatiLocoFornitori(DataInizio, DataFine)
        On Error GoTo Errore_
        cn.Execute(sql)
        ' Plain assignment starts a fresh statement in the shared buffer, so no text from the
        ' first view carries over.
        sql = " CREATE VIEW [VediExpLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaLocoExpSal(DataInizio, DataFine)
        On Error GoTo Errore_
        cn.Execute(sql)

        Exit Sub
Errore_:
        ' If the first CREATE fails, the message is shown and `Resume Next` moves on, so the
        ' second view is still attempted.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same two-view sequence as `VediFornitoriPagatiLoco`, but both tails come from the `...Sede`
    ''' helpers, which take `C_Sede` as an extra argument.
    ''' </summary>
    Public Sub VediFornitoriPagatiLocoSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double)
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        On Error Resume Next
        sql = "drop view " & "VediFornitoriPagatiLoco" & NomePc
        cn.Execute(sql)
        sql = "drop view " & "VediExpLoco" & NomePc
        cn.Execute(sql)
        On Error GoTo Errore_
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        sql = " CREATE VIEW [VediFornitoriPagatiLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaPagatiLocoFornitoriSede(DataInizio, DataFine, C_Sede)
        On Error GoTo Errore_
        cn.Execute(sql)
        sql = " CREATE VIEW [VediExpLoco" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " (cast(sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))) as PagatoLoco"
        sql = sql & StringaLocoExpSalSede(DataInizio, DataFine, C_Sede)
        On Error GoTo Errore_
        cn.Execute(sql)

        Exit Sub
Errore_:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds `salElig&lt;NomePc&gt;` with one row per account of the current project.
    ''' `Contabilizzato` is the all-time Dare-minus-Avere total and `Eleggibile` is the same total
    ''' limited to `DataAvvio`..`DataClose`.
    ''' </summary>
    Public Sub CreaVistaContEl(ByVal DataAvvio As Date, ByVal DataClose As Date)
        On Error Resume Next
        ' The drop runs before the date checks, so an early exit below leaves no `salElig` view
        ' rather than a stale one.
        sql = "drop view " & "salElig" & NomePc
        EseguiSqlComm(sql)
        If IsNothing.IsNt(DataAvvio) Then Exit Sub
        If IsNothing.IsNt(DataClose) Then Exit Sub
        If IsDate(DataAvvio) = False Then Exit Sub
        If IsDate(DataClose) = False Then Exit Sub
        sql = "create view " & "salElig" & NomePc
        sql = sql & vbCrLf & "  as "
        sql = sql & vbCrLf & "  (SELECT TOP 100 PERCENT  "
        sql = sql & vbCrLf & "  conti.IDConto, "
        sql = sql & vbCrLf & "  conti.IDprogetto, "
        sql = sql & vbCrLf & "  Conti.ContoReport, "
        sql = sql & vbCrLf & "  conti.NomeConto, "
        ' Each total is a correlated subquery evaluated twice, once in the test and once in the
        ' result, so that an account with no qualifying rows shows 0 instead of NULL. For example,
        ' an account with no ledger lines gets `Contabilizzato` = 0.
        sql = sql & vbCrLf & "  CASE WHEN "
        sql = sql & vbCrLf & "  (SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"  'BudgetRealizzato
        sql = sql & vbCrLf & "  FROM " & NomeContabilità
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idconto = conti.idconto "
        ' The exclusion is matched on both transaction number and sede. For example, transaction 7
        ' at sede 2 is left out entirely if any of its lines posts to an opening or closing
        ' account, while transaction 7 at sede 3 still counts.
        sql = sql & vbCrLf & "  and  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast(("
        sql = sql & vbCrLf & "  SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"  'BudgetRealizzato
        sql = sql & vbCrLf & "  FROM " & NomeContabilità
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idconto = conti.idconto "
        sql = sql & vbCrLf & "  and  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "  ) AS decimal(18, 2))"
        sql = sql & vbCrLf & "  END "
        sql = sql & vbCrLf & "  AS "
        sql = sql & vbCrLf & "   Contabilizzato "
        ' `Eleggibile` repeats the `Contabilizzato` subquery and adds a date filter, so it can
        ' never include rows that `Contabilizzato` leaves out.
        sql = sql & vbCrLf & " , CASE WHEN "
        sql = sql & vbCrLf & "  (SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"  'BudgetRealizzato
        sql = sql & vbCrLf & "  FROM " & NomeContabilità
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idconto = conti.idconto "
        sql = sql & vbCrLf & "  and  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "  and "
        ' `DataRep` chooses which column the period applies to, either `datatransazione` or
        ' `DataReport`. The same choice is repeated below so that the CASE test and its value
        ' agree.
        If DataRep = False Then
            sql = sql & vbCrLf & "  datatransazione "
        Else
            sql = sql & vbCrLf & "  DataReport "
        End If
        ' BETWEEN includes both bounds, so postings dated exactly `DataAvvio` or `DataClose` are
        ' counted.
        sql = sql & vbCrLf & "  between " & StringaData(DataAvvio)
        sql = sql & vbCrLf & "  and " & StringaData(DataClose)
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast(("
        sql = sql & vbCrLf & "  SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"  'BudgetRealizzato
        sql = sql & vbCrLf & "  FROM " & NomeContabilità
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idconto = conti.idconto "
        sql = sql & vbCrLf & "  and  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & "  or B.Idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "  and "
        If DataRep = False Then
            sql = sql & vbCrLf & "  datatransazione "
        Else
            sql = sql & vbCrLf & "  DataReport "
        End If
        sql = sql & vbCrLf & "  between " & StringaData(DataAvvio)
        sql = sql & vbCrLf & "  and " & StringaData(DataClose)
        sql = sql & vbCrLf & "  ) AS decimal(18, 2))"
        sql = sql & vbCrLf & "  END "
        sql = sql & vbCrLf & "  AS "
        sql = sql & vbCrLf & "   Eleggibile "
        sql = sql & vbCrLf & "  FROM conti "
        '  caso unione
        sql = sql & vbCrLf & "  where (conti.IDprogetto =  " & Id_Progetto
        ' When `S_Unione` is set, the `Stringa_UnioneC` text is inserted inside the parenthesised
        ' project condition so it can widen the account selection.
        If S_Unione = True Then
            sql = sql & vbCrLf & Stringa_UnioneC
        End If
        ' This parenthesis closes the project condition opened above, so the union text must stay
        ' before it.
        sql = sql & vbCrLf & ")"
        ' The grouping keys are the four selected `conti` columns, which yields one row per
        ' distinct combination of them.
        sql = sql & vbCrLf & "  GROUP BY  "
        sql = sql & vbCrLf & "  conti.IDConto, "
        sql = sql & vbCrLf & "  conti.IDprogetto, "
        sql = sql & vbCrLf & "  Conti.ContoReport, "
        sql = sql & vbCrLf & "  conti.NomeConto"
        sql = sql & vbCrLf & "  )"
        ' Until this point `On Error Resume Next` is active. From here, a failing CREATE is
        ' reported by message box.
        On Error GoTo Errore_
        cn.Execute(sql)
        Exit Sub
Errore_:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
