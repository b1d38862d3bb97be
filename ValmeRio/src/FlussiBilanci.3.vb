' Builds the SQL text for three ledger summaries. Each starts from the SELECT returned by
' StringaAvere and appends FROM, WHERE, GROUP BY and ORDER BY clauses. Every filter comes from
' module-level state: NomeContabilità, DataInizio, DataFine, C_sede, C_Coord, Escluso, C_Progetto,
' Id_Area, C_Donor, BitSede and BitProject. All three join gruppicoge, GruppiCogeRiclCee and the
' ledger table P, limit rows to a date range, and keep only transactions with a line on an account
' whose idmastro is 3 and whose idgruppi starts with 'C.IV'. They differ in which P rows they
' keep: macro 1 groups, non-C.IV groups outside closing transactions, or a set of transfer
' accounts. Each function writes into the shared sql field, so calling one replaces any text
' another left there. Any non-aggregated column that StringaAvere selects has to appear in the
' GROUP BY lists built here.
Partial Module FlussiBilanci

    Private Function StringaQueryProv() As String

        ' Select Case BitSede with Case cf runs the branch only when BitSede is True, so cf is
        ' just the Boolean True used as the case value.
        Dim cf As Boolean = True

        ' Assigning here discards whatever sql held before, so the result depends only on the
        ' current module state.
        sql = StringaAvere()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' NomeContabilità is spliced in as a table name. P is the ledger whose rows are summed,
        ' and B in the subqueries refers to the same table.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' AreeGeografiche is needed only by the coordinator filter below, so it is joined only
        ' when C_Coord is set. Being an inner join, it also drops P rows whose IdSedeAmm has no
        ' AreeGeografiche row, even when C_sede decides the site filter.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both endpoints. StringaData turns DataInizio and DataFine into literals
        ' the database accepts.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' Only groups of macro 1 are summed here, unlike the cash and transfer queries, which have
        ' no macro filter.
        sql = sql & vbCrLf & " and (G.idmacro = 1)"
        ' The correlated EXISTS keeps a P row only if the same transaction has a line on an
        ' account with idmastro 3 and a C.IV group. A transaction is identified by the pair
        ' NumeroTransazione and idsede, not by the number alone.
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"

        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        ' With Escluso the pattern only matches groups ending in '.2'. For example, 'C.IV.3.2'
        ' matches and 'C.IV.3.1' does not. Without Escluso, any group starting with 'C.IV'
        ' qualifies.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "
        ' The inner conditions repeat the C_sede test, so inside this block the choice depends
        ' only on Escluso. A set C_sede always takes priority over C_Coord.
        If Not IsNt(C_sede) Then


            If Not IsNt(C_sede) And Escluso Then

                sql = sql & vbCrLf & " and ("
                ' With Escluso, a row counts for the site through its competence site only when
                ' its administering site is not 1. Through its administering site it always
                ' counts. With C_sede = 5: comp 5 and amm 1 is dropped, comp 5 and amm 7 is kept,
                ' comp 2 and amm 5 is kept.
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"

            ElseIf Not IsNt(C_sede) Then

                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        Else

            ' The coordinator filter applies only when no single site is chosen. It accepts rows
            ' whose competence site, administering site, or administering site's IdSedePrincipale
            ' equals C_Coord.
            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        If Escluso Then
            ' Escluso adds a second restriction on top of the narrower C.IV pattern and site rule:
            ' only rows with loco = 1 are summed.
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            ' C_Progetto is concatenated without quotes, so it is read as a number in the SQL.
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            ' An area filter keeps rows whose reporting project is listed in AreaBilProgetti under
            ' Id_Area. Rows with no reporting project cannot match.
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Single quotes in C_Donor are doubled so they cannot end the literal; for example,
            ' O'Brien becomes 'O''Brien'. Because the comparison is LIKE, any % or _ in C_Donor
            ' acts as a wildcard.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If


        ' G.IDGruppo is grouped on but not sorted on. Every ORDER BY column also appears in this
        ' GROUP BY.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "  GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        ' When BitSede is True, totals are split per pair of competence and administering site,
        ' and the ORDER BY below adds the same two columns.
        Select Case BitSede
            Case cf
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        ' When BitProject is True, totals are split per reporting project. This column is added
        ' after the site columns in both GROUP BY and ORDER BY, so the two lists stay aligned.
        Select Case BitProject
            Case cf
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & "  GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case cf
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case cf

                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select
        ' The returned text is also left in the shared sql field.
        Return sql

    End Function
    ''' <summary>
    ''' Shares the joins and filters of the macro 1 query but sums non-C.IV groups. It drops
    ''' transactions that touch the closing accounts and sorts by GC.Ordine first.
    ''' </summary>
    Private Function StringaQueryCash() As String


        Dim cf As Boolean = True

        sql = StringaAvere()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' P's own group must not start with 'C.IV', while the EXISTS below needs another line of
        ' the transaction on a C.IV account. Together they sum the counterpart lines of those
        ' transactions rather than the C.IV lines themselves.
        sql = sql & vbCrLf & "           and  NOT (G.idgruppi like 'C.IV%')"
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"

        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        ' Same Escluso choice of C.IV pattern as in the macro 1 query: only groups ending in '.2'
        ' qualify when Escluso is set.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "
        If Not IsNt(C_sede) Then


            ' Same site rule as in the macro 1 query. With Escluso, a competence match is ignored
            ' when the administering site is 1.
            If Not IsNt(C_sede) And Escluso Then

                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"

            ElseIf Not IsNt(C_sede) Then

                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        Else

            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If

        ' Escluso again limits rows to loco = 1, after the site and coordinator filters.
        If Escluso Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Doubled quotes keep the donor name inside the literal; wildcards in it still apply
            ' through LIKE.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Any transaction with a line on either closing account is removed entirely. Both
        ' Id_contoChiusuraP and Id_contoChiusuraE need to yield a value, since an empty one would
        ' leave "b.idconto =" with nothing to compare.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " GROUP BY "
        ' GC.Ordine leads both GROUP BY and ORDER BY, so rows come out in the sequence
        ' GruppiCogeRiclCee defines, not alphabetically by group code.
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case cf
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case cf
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case cf
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case cf

                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select
        Return sql

    End Function
    ''' <summary>
    ''' Sums only ledger rows posted to a set of transfer, remittance, loan, exchange difference and
    ''' income accounts. Like the other two queries, it requires the transaction to touch a C.IV
    ''' account. It has neither the macro filter nor the closing-account exclusion.
    ''' </summary>
    Private Function StringaQueryTrasf() As String


        Dim cf As Boolean = True

        sql = StringaAvere()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and ("
        ' F_ContoTransfers and Id_ContoIntroiti are always included without an IsNt check, so both
        ' must return an account id. The other accounts are optional.
        sql = sql & vbCrLf & "     (  P.idconto = " & F_ContoTransfers()
        sql = sql & ")"
        ' Each optional account function is called twice: once to test for a value and once to
        ' insert it. An account with no value adds no OR term. If only F_ContoInvii had a value,
        ' the group would read (transfers) OR (invii) OR (introiti).
        If Not IsNt(F_ContoInviiTraloco()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & F_ContoInviiTraloco() & ")"
        If Not IsNt(F_ContoInviiDaloco()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & F_ContoInviiDaloco() & ")"
        If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & F_ContoTransfersDaLoco() & ")"
        If Not IsNt(F_ContoPrestitiAProgetti()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & F_ContoPrestitiAProgetti() & ")"
        If Not IsNt(F_ContoInvii()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & F_ContoInvii() & ")"
        If Not IsNt(Id_contoDiffCambioP()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & Id_contoDiffCambioP() & ")"
        If Not IsNt(Id_contoDiffCambioA()) Then sql = sql & vbCrLf & "  OR ( P.idconto = " & Id_contoDiffCambioA() & ")"
        sql = sql & vbCrLf & "  OR (  P.idconto = " & Id_ContoIntroiti() & ")"
        ' This parenthesis closes the OR group. Without it, the AND terms that follow would bind
        ' only to the last OR term, because SQL evaluates AND before OR.
        sql = sql & vbCrLf & "     )"
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        ' With Escluso the C.IV line must be on a group ending in '.2'. Otherwise any C.IV group
        ' qualifies.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.IdMastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.IdMastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & "           ))  "

        If Not IsNt(C_sede) Then


            ' Same Escluso site rule as the other queries: competence site counts only when the
            ' administering site is not 1.
            If Not IsNt(C_sede) And Escluso Then

                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"

            ElseIf Not IsNt(C_sede) Then

                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        Else

            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If

        ' Escluso limits transfer rows to loco = 1 as well.
        If Escluso Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Grouping keeps G.IDGruppo in addition to the ordered columns, so two groups sharing a
        ' code, account and details still give separate totals.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case cf
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case cf
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        ' Site columns are added to ORDER BY in the same order as in GROUP BY, so site-split
        ' totals stay sorted within each group.
        Select Case BitSede
            Case cf
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case cf
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        ' The result is also left in sql, replacing any text built by the other two functions.
        Return sql

    End Function


End Module
