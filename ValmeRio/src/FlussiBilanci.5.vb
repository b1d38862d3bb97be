' Builds two SELECT statements over the ledger table named by NomeContabilità, joined to the
' account groups and their reclassification rows and restricted to account macro 3 within a
' transaction date range. The first statement sums postings on the C.IV group accounts, which are
' the same accounts used as the closing liquidity balance. The second statement takes postings on
' other macro-3 accounts, but only from transactions that also touch a C.IV account. Both
' functions write into the shared module-level sql variable and return it. Both read the same
' module filters (C_sede, C_Coord, Escluso, C_Progetto, Id_Area, C_Donor, BitSede, BitProject), so
' these must be set before the call.
Imports System.Math

Partial Module FlussiBilanci
    ''' <summary>
    ''' Returns the query text built in the module-level sql, not in the function's own return
    ''' variable, so any earlier content of sql is overwritten by the first assignment.
    ''' </summary>
    Private Function StringaQuerySaldoLiqFinale() As String
        Dim Voce As Boolean
        StringaQuerySaldoLiqFinale = ""
        Voce = True

        ' The column list comes from StringaBanche, and the GROUP BY below is the only grouping
        ' applied to it.
        sql = StringaBanche()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' AreeGeografiche is joined only when a coordination site is given, because the C_Coord
        ' filter below is the only place that references it; the two conditions must stay in step
        ' or the query will name a table that was never joined.
        If IsNt(C_Coord) Then
        Else
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "

        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' With Escluso the LIKE pattern keeps only group codes starting with C.IV and ending in
        ' .2; otherwise every C.IV code qualifies.
        If Escluso Then
            sql = sql & vbCrLf & " and (G.idmacro = 3) and (G.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (G.idmacro = 3) and (G.idgruppi like 'C.IV%') "
        End If

        ' tolgo i giroconti 
        sql = sql & vbCrLf & " and (NOT EXISTS"
        ' A transaction is identified by the pair NumeroTransazione and idsede, so one line on
        ' either closing account drops every row of that transaction, not just that line.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("

        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        ' The inner repeat of the C_sede test is always true here, so Escluso alone picks the
        ' branch; for example, with C_sede = 5 and Escluso the text becomes (P.idsedecompetenza= 5
        ' and not p.idsedeamm = 1) Or (P.idsedeamm= 5).
        If Not IsNt(C_sede) Then
            If Not IsNt(C_sede) And Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                If Not IsNt(C_sede) Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
                End If
            End If
        Else
            ' The coordination filter applies only when no single site is given, and it matches a
            ' row by its competence site, its administrative site, or the parent site of its
            ' administrative area.
            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If

        ' Escluso also restricts rows to those with loco = 1, on top of the narrower group pattern
        ' above.
        If Escluso Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If

        ' A row passes only if its reporting project is listed in AreaBilProgetti for the given
        ' area.
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        ' Single quotes are doubled so the donor text stays one SQL literal; since it is used with
        ' LIKE, any % or _ it contains act as wildcards.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If



        ' Rows are summed per account group and reclassification line; ORDER BY repeats the same
        ' keys except G.IDGruppo.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        If BitSede = Voce Then
        End If
        If BitProject = Voce Then
        End If
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "


        Return sql
    End Function
    ''' <summary>
    ''' Selects the columns from StringaAvere for postings on non-C.IV macro-3 groups whose
    ''' transaction also moves a C.IV account. It applies the same transfer exclusions and filters,
    ''' and can also split results by site or project.
    ''' </summary>
    Private Function StringaQueryCreditiCash() As String

        Dim Voce As Boolean
        StringaQueryCreditiCash = ""
        Voce = True
        sql = StringaAvere()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        If IsNt(C_Coord) Then
        Else
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "

        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' This is the complement of the first function's pattern: only macro-3 groups whose code
        ' does not start with C.IV are kept here.
        sql = sql & vbCrLf & "           and (G.idmacro = 3)"
        sql = sql & vbCrLf & "           and  NOT (G.idgruppi like 'C.IV%')"

        ' The liquidity side is checked through Conti (idmastro and idgruppi) on any line of the
        ' same transaction, so the C.IV condition is met by the counterpart line and not by P
        ' itself.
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

        ' tolgo i giroconti 
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede )"
        sql = sql & vbCrLf & "           and ( "

        ' F_ContoTransfers opens the OR chain without a leading OR and Id_ContoIntroiti closes it,
        ' so optional accounts must be added between them; each optional one is included only when
        ' its id is not null.
        sql = sql & vbCrLf & " (B.idconto = " & F_ContoTransfers() & ")"
        If Not IsNt(F_ContoInviiTraloco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiTraloco() & ")"
        End If
        If Not IsNt(F_ContoInviiDaloco()) Then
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
        If Not IsNt(Id_contoDiffCambioP()) Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & Id_contoDiffCambioP() & ")"
        End If
        If Not IsNt(Id_contoDiffCambioA()) Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & Id_contoDiffCambioA() & ")"
        End If
        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & "))"
        ' These closing parentheses end the subquery and the NOT EXISTS group opened above.
        sql = sql & vbCrLf & " ))  "

        ' Same site and coordination logic as in the first function, relying on the
        ' AreeGeografiche join being added under the same C_Coord test.
        If Not IsNt(C_sede) Then
            If Not IsNt(C_sede) And Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                If Not IsNt(C_sede) Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
                End If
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


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        ' Voce is True, so these columns are added only when BitSede or BitProject is True,
        ' splitting each group's totals by site pair or by reporting project.
        If BitSede = Voce Then
            sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
            sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End If
        If BitProject = Voce Then
            sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End If
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        ' The ORDER BY gets the same optional columns as the GROUP BY, so the rows for one account
        ' group stay ordered by site and project.
        If BitSede = Voce Then
            sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
            sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End If
        If BitProject = Voce Then
            sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End If


        Return sql
    End Function

End Module
