' Builds two SQL query strings for cash-flow statement figures. One takes credit-side amounts
' (from StringaAvere) on macro-group 2 ledger groups outside C.IV, for transactions that touch a
' C.IV account. The other takes debit-side amounts (from StringaDare) on macro-group 4 groups, for
' transactions with no C.IV leg. Both join ledger groups to their reclassification and to the
' accounting table named by NomeContabilità, then add the same date, site, coordinator, project,
' area and donor filters. Both read module-level settings (DataInizio, DataFine, Escluso, C_sede,
' C_Coord, C_Progetto, id_Area, C_Donor, BitSede, BitProject) and overwrite the shared sql field,
' so those settings must be set before either call.
Partial Module FlussiBilanci


    ''' <summary>
    ''' Returns the credit-side query for non-cash macro-2 groups whose transactions include a C.IV
    ''' account and none of the excluded transfer, exchange-difference or income accounts.
    ''' </summary>
    Private Function StringaQueryDebitiCash() As String
        Dim BitE As Boolean = True

        ' sql is module-level, so this replaces any query built earlier, and the field still holds
        ' this query after the return.
        sql = StringaAvere()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        ' The inner join drops any ledger group that has no reclassification row with the same
        ' macro and code.
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        ' NomeContabilità is pasted in as a table name, so it decides which accounting table
        ' (alias P) the amounts come from; each P row attaches to its group by idgruppo.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"

        ' AreeGeografiche is joined only when a coordinator is set, because only the coordinator
        ' filter below refers to AreeGeografiche.IdSedePrincipale.
        If Not IsNt(C_Coord) Then
            'Se è Coord
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both DataInizio and DataFine; StringaData turns each date into its SQL
        ' literal.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio) & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine) & vbCrLf & " )"
        sql = sql & vbCrLf & "           and (G.idmacro = 2)"
        'Esclusiano tutti gli automatismi che vanno nella C.IV.1
        sql = sql & vbCrLf & "           and  NOT (G.idgruppi like 'C.IV%')"
        ' Keeps a row only if its transaction (same NumeroTransazione and idsede) has a row on a
        ' mastro-3 account in a C.IV group; with Escluso the code must also end in ".2", so
        ' 'C.IV.1.2' matches but 'C.IV.1' does not.
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        If Escluso Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "
        ' Drops the whole transaction if any of its rows on the same site uses one of the listed
        ' accounts; each optional account is added only when its lookup returns a value.
        sql = sql & vbCrLf & " and not  EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede )"
        sql = sql & vbCrLf & "           and ( "
        'Transfers First
        sql = sql & vbCrLf & " (B.idconto = " & F_ContoTransfers() & ")"

        If Not IsNt(F_ContoInviiTraloco()) Then
            'I trasloco sono sul Coge anche se in Contabilita non ci sono 
            'knowledge earn ovviamente se c'è quello dell'anno prima è importante
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiTraloco() & ")"
        End If

        If Not IsNt(F_ContoInviiDaloco()) Then
            'I trasloco sono sul Coge anche se in Contabilita non ci sono 
            'knowledge earn ovviamente se c'è quello dell'anno prima è importante
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiDaloco() & ")"
        End If

        If Not IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfersDaLoco() & ")"
        End If

        If Not IsNt(F_ContoPrestitiAProgetti()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoPrestitiAProgetti() & ")"
        End If
        If Not IsNt(F_ContoInvii()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInvii() & ")"
        End If

        'Diff Cambio
        If Not IsNt(Funzioni_leggi_conto_fornitori.Id_contoDiffCambioP()) Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoDiffCambioP() & ")"
        End If
        If Not IsNt(Funzioni_leggi_conto_fornitori.Id_contoDiffCambioA()) Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoDiffCambioA() & ")"
        End If

        ' The income account is always last and closes the OR group, the account condition and the
        ' NOT EXISTS subquery.
        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & ")))"



        ' The site filter wins over the coordinator filter; the coordinator filter applies only
        ' when no site is set.
        If Not IsNt(C_sede) Then
            If Not IsNt(C_sede) And Escluso Then

                sql = sql & vbCrLf & " and ("

                ' With Escluso, a competence-site match counts only when the admin site is not 1:
                ' for C_sede = 5, a row with competence 5 and admin 1 is left out, while a row
                ' with admin 5 is kept.
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"

                'Ginevra No Competenza perchè quella è di New York -> un caso bizzarro
                sql = sql & vbCrLf & "   )"

            ElseIf Not IsNt(C_sede) Then
                ' Without Escluso, a match on either the competence site or the admin site is
                ' enough.
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf Not IsNt(C_Coord) Then
            ' For a coordinator, a row matches on its competence site, on its admin site, or on
            ' the principal site of its admin site's geographic area.
            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        ' Escluso also keeps only rows with loco = 1, in addition to the narrower C.IV pattern and
        ' site rule above.
        If Escluso Then
            'Solo per le SITO Moscow'
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        'Progetto
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        ' Keeps rows whose reporting project is listed in AreaBilProgetti for the chosen area.
        If Not IsNt(id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        'DONOR
        If Not IsNt(C_Donor) Then

            ' Single quotes in C_Donor are doubled so the name stays inside the literal; LIKE
            ' still treats any % or _ in it as wildcards.
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' BitSede and BitProject split the totals by competence and admin site and by reporting
        ' project; the same columns are added to ORDER BY so sorting follows the grouping.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        If BitSede Then
            sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
            sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End If
        If BitProject Then
            sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End If


        ' This ordering has no G.IDGruppo, so groups with the same account, budget item and
        ' details come out in no fixed order between them.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        If BitSede Then
            sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
            sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End If
        If BitProject Then
            sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End If

        Return sql


    End Function

    ''' <summary>
    ''' Returns the debit-side query for macro-4 groups whose transactions have no C.IV account row,
    ''' with the same site, project, area and donor filters as the credit query.
    ''' </summary>
    Private Function StringaQueryOneriNC() As String
        Dim BitE As Boolean = True

        ' Overwrites the shared sql field in the same way, so only the most recently built query
        ' stays in it.
        sql = StringaDare()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"

        If Not IsNt(C_Coord) Then
            'Se è Coord
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio) & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine) & vbCrLf & " )"
        ' Unlike the credit query, all macro-4 groups are kept, and no C.IV code is excluded on G.
        sql = sql & vbCrLf & "           and (G.idmacro = 4)"
        ' The reverse of the credit query's test: a transaction with any mastro-3 C.IV row on the
        ' same site (only codes ending ".2" under Escluso) is dropped, so only non-cash
        ' transactions remain.
        sql = sql & vbCrLf & " and ( NOT  EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        If Escluso Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "

        ' The site, coordinator, Escluso, project, area and donor filters below match the credit
        ' query, including the admin-site-1 rule under Escluso.
        If Not IsNt(C_sede) Then
            If Not IsNt(C_sede) And Escluso Then

                sql = sql & vbCrLf & " and ("

                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"

                'Ginevra No Competenza perchè quella è di New York -> un caso bizzarro
                sql = sql & vbCrLf & "   )"

            ElseIf Not IsNt(C_sede) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        If Escluso Then
            'Solo per le SITO Moscow'
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        'Progetto
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        'DONOR
        If Not IsNt(C_Donor) Then

            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' The grouping columns are the same as in the credit query, so both result sets split the
        ' totals the same way.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        If BitSede Then
            sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
            sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End If
        If BitProject Then
            sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End If


        ' Here G.IDGruppo follows GC.Conto, so groups that share a reclassified account are sorted
        ' by group id before budget item.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        If BitSede Then
            sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
            sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End If
        If BitProject Then
            sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End If

        ' The query returned is the same string left in the shared sql field.
        Return sql


    End Function
End Module
