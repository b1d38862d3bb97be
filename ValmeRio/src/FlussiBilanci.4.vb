' Builds the SQL text of three grouped queries over the ledger table named by NomeContabilità
' (alias P), which is joined to gruppicoge and GruppiCogeRiclCee. The first covers C.IV rows dated
' DataInizio in opening transactions. The second covers macro-4 rows in the period whose
' transaction also posts to a C.IV account. The third covers macro-4 rows in the period linked to
' bustetesta or acquisti payment records. Each function starts from a select prefix (StringaBanche
' or StringaDare), appends the same joins, and then applies the same site, coordination, project,
' area and donor filters read from module state. StringaQueryCashIni and StringaQueryBuste build
' into the module-level sql and return it, so each call discards what the other left there;
' StringaQueryOneri builds in a local.
Imports System.Data.OleDb
Partial Module FlussiBilanci


    ''' <summary>
    ''' Returns the opening query: rows dated exactly DataInizio in macro 3 groups coded C.IV…, kept
    ''' only when their transaction contains the account from Id_contoApertura.
    ''' </summary>
    Private Function StringaQueryCashIni() As String
        ' Overwrites the shared module-level sql, starting from the StringaBanche prefix.
        sql = StringaBanche()


        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        ' NomeContabilità is inserted unquoted as a table name, so it must hold a valid table
        ' name.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' The AreeGeografiche join is added only when C_Coord is set, the only case in which the
        ' coordination filter can reference it. Being an inner join, it also drops ledger rows
        ' whose IdSedeAmm has no area row, even when C_sede decides the site filter.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If


        sql = sql & vbCrLf & " WHERE     "
        ' Equality, not a range: only transactions dated on DataInizio count as opening entries.
        sql = sql & vbCrLf & " ( P.DataTransazione = "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " )"

        ' 'C.IV%' matches any code starting with C.IV, while 'C.IV%.2' also requires a trailing
        ' .2. For example, C.IV.1 passes only without Escluso, and C.IV.2 passes either way.
        If Escluso Then
            sql = sql & vbCrLf & " and (G.IDMacro = 3) and (G.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (G.IDMacro = 3) and (G.idgruppi like 'C.IV%') "
        End If

        ' Correlated subquery: a transaction is identified by NumeroTransazione together with
        ' idsede, and the row stays only if that transaction also has a line on the opening
        ' account. This leaves out ordinary C.IV movements dated the same day.
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " )))  "

        ' C_sede takes precedence: when it is set, C_Coord is ignored. C_Coord is used only when
        ' C_sede is null, and with neither set there is no site restriction.
        If Not IsNt(C_sede) Then

            ' With Escluso, a row matches on its competence site only if its administrative site
            ' is not 1, or else on its administrative site. Without Escluso, either column equal
            ' to C_sede is enough. Example: C_sede=7, competence 7, administrative 1 is kept
            ' without Escluso and dropped with it.
            If Not IsNt(C_sede) And Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & " " & " Or " & " ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf Not IsNt(C_sede) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR" & " " & " P.idsedeamm= " & C_sede & "   " & ")"
            End If
        ElseIf Not IsNt(C_Coord) Then
            ' Example: C_Coord=5 keeps a row whose competence site is 5, whose administrative site
            ' is 5, or whose administrative site belongs to an area with principal site 5.
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & " " & " Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If

        ' Escluso narrows on three points: the site rule above, the C.IV pattern, and rows with
        ' P.loco = 1.
        If Escluso Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        ' C_Progetto, C_sede, C_Coord and Id_Area are concatenated unquoted, so each must render
        ' as a numeric SQL literal.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"

        End If
        ' Keeps only rows whose reporting project is listed in AreaBilProgetti under the chosen
        ' area.
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and " & " "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' The donor is matched with LIKE against the finanziatore of the row's reporting project.
        ' Each single quote is doubled so the value stays inside the literal, and any % or _ in it
        ' acts as a wildcard.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Every non-aggregated column produced by the select prefix must appear in this list, or
        ' the grouped query is rejected.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.IDMacro "
        sql = sql & vbCrLf & ", G.IdGruppi "
        sql = sql & vbCrLf & ", GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        ' Both blocks add nothing here, so the opening query groups the same way whatever BitSede
        ' and BitProject hold.
        Select Case BitSede
            Case True
            Case False
        End Select
        Select Case BitProject
            Case True
        End Select
        'ripeto gli stessi campi dopo un Order
        sql = sql & vbCrLf & " Order BY "
        ' A grouped query may only be ordered by grouped columns or aggregates, so any column
        ' added here must also be added above.
        sql = sql & vbCrLf & " GC.IDMacro "
        sql = sql & vbCrLf & ", G.IdGruppi "
        sql = sql & vbCrLf & ", GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        StringaQueryCashIni = sql

    End Function

    ''' <summary>
    ''' Returns macro-4 rows dated in the period whose transaction also posts to a mastro 3 C.IV
    ''' account. Transactions containing the accounts from Id_contoDiffCambioP or
    ''' Id_contoDiffCambioA are left out.
    ''' </summary>
    Private Function StringaQueryOneri() As String

        ' Builds in a local variable, so the module-level sql is left untouched.
        Dim sqlOneri As String = StringaDare()
        sqlOneri = sqlOneri & vbCrLf & " FROM         "
        sqlOneri = sqlOneri & vbCrLf & " gruppicoge AS G "
        sqlOneri = sqlOneri & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        sqlOneri = sqlOneri & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        If Not IsNt(C_Coord) Then
            sqlOneri = sqlOneri & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sqlOneri = sqlOneri & vbCrLf & " WHERE     "
        ' BETWEEN includes both DataInizio and DataFine.
        sqlOneri = sqlOneri & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & " )"

        sqlOneri = sqlOneri & vbCrLf & " and (G.idmacro = 4)"

        ' Here the C.IV test is on Conti, reached through the other lines of the same transaction
        ' (same number and site), not on the row's own group.
        sqlOneri = sqlOneri & vbCrLf & " and ( EXISTS"
        sqlOneri = sqlOneri & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sqlOneri = sqlOneri & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sqlOneri = sqlOneri & vbCrLf & "           WHERE"
        sqlOneri = sqlOneri & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sqlOneri = sqlOneri & vbCrLf & "           and B.idsede =  P.idsede"
        If Escluso Then
            sqlOneri = sqlOneri & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sqlOneri = sqlOneri & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        ' Closes both the subquery and the EXISTS group, on the same line.
        sqlOneri = sqlOneri & " ))  "
        ' The NOT EXISTS lists only the account ids that are set. Both set gives two alternatives
        ' joined by OR, only A set gives the single alternative at 153, and neither set omits the
        ' clause, since an empty "and ()" would not parse.
        If Not IsNt(Id_contoDiffCambioP) Or Not IsNt(Id_contoDiffCambioA) Then
            sqlOneri = sqlOneri & vbCrLf & " and NOT  (EXISTS"
            sqlOneri = sqlOneri & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS BB "
            sqlOneri = sqlOneri & vbCrLf & "           WHERE"
            sqlOneri = sqlOneri & vbCrLf & "           BB.NumeroTransazione =  P.NumeroTransazione"
            sqlOneri = sqlOneri & vbCrLf & "           and BB.idsede =  P.idsede"
            sqlOneri = sqlOneri & vbCrLf & " and ("
            If Not IsNt(Id_contoDiffCambioP) Then
                sqlOneri = sqlOneri & vbCrLf & "  ( BB.idconto = " & Id_contoDiffCambioP() & ")"
                If Not IsNt(Id_contoDiffCambioA) Then
                    sqlOneri = sqlOneri & vbCrLf & "  OR ( BB.idconto = " & Id_contoDiffCambioA() & ")"
                End If
            Else
                sqlOneri = sqlOneri & vbCrLf & "   ( BB.idconto = " & Id_contoDiffCambioA() & ")"
            End If
            sqlOneri = sqlOneri & vbCrLf & "     )"
            sqlOneri = sqlOneri & vbCrLf & " ))  "
        End If

        If Not IsNt(C_sede) Then

            If Not IsNt(C_sede) And Escluso Then
                sqlOneri = sqlOneri & vbCrLf & " and ("
                sqlOneri = sqlOneri & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sqlOneri = sqlOneri & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sqlOneri = sqlOneri & vbCrLf & "   )"
            ElseIf Not IsNt(C_sede) Then
                sqlOneri = sqlOneri & vbCrLf & " AND"
                sqlOneri = sqlOneri & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR" & " " & " P.idsedeamm= " & C_sede & "   " & ")"
            End If
        ElseIf Not IsNt(C_Coord) Then
            sqlOneri = sqlOneri & vbCrLf & " and ("
            sqlOneri = sqlOneri & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sqlOneri = sqlOneri & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sqlOneri = sqlOneri & vbCrLf & " " & " Or "
            sqlOneri = sqlOneri & vbCrLf & " P.idsedeamm= " & C_Coord
            sqlOneri = sqlOneri & vbCrLf & "   )"
        End If

        If Escluso Then
            sqlOneri = sqlOneri & vbCrLf & " AND (P.loco = 1)"
        End If
        If Not IsNt(C_Progetto) Then
            sqlOneri = sqlOneri & vbCrLf & " and ("
            sqlOneri = sqlOneri & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sqlOneri = sqlOneri & vbCrLf & "   )"

        End If
        If Not IsNt(Id_Area) Then
            sqlOneri = sqlOneri & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sqlOneri = sqlOneri & vbCrLf & " where IdAreaBil =" & Id_Area
            sqlOneri = sqlOneri & vbCrLf & " and " & " "
            sqlOneri = sqlOneri & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sqlOneri = sqlOneri & vbCrLf & "  ) "
        End If

        If Not IsNt(C_Donor) Then
            sqlOneri = sqlOneri & vbCrLf & " and ( EXISTS"
            sqlOneri = sqlOneri & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sqlOneri = sqlOneri & vbCrLf & "    WHERE"
            sqlOneri = sqlOneri & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sqlOneri = sqlOneri & vbCrLf & "       and ("
            sqlOneri = sqlOneri & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sqlOneri = sqlOneri & vbCrLf & "   )))  "
        End If
        sqlOneri = sqlOneri & vbCrLf & " GROUP BY "
        ' GC.Ordine leads both grouping and ordering, so the output follows GruppiCogeRiclCee
        ' order.
        sqlOneri = sqlOneri & vbCrLf & " GC.Ordine"
        sqlOneri = sqlOneri & vbCrLf & ", GC.IDMacro "
        sqlOneri = sqlOneri & vbCrLf & ", G.IdGruppi "
        sqlOneri = sqlOneri & vbCrLf & ", GC.Conto"
        sqlOneri = sqlOneri & vbCrLf & ", G.IDGruppo "
        sqlOneri = sqlOneri & vbCrLf & ", G.BudgetItem "
        sqlOneri = sqlOneri & vbCrLf & ", G.Dettagli "
        ' BitSede adds both site columns and BitProject adds the reporting project, splitting each
        ' total into one row per site pair or per project. The same columns are repeated in ORDER
        ' BY below to keep the two lists aligned.
        Select Case BitSede
            Case True
                sqlOneri = sqlOneri & vbCrLf & ",  P.IdSedeCompetenza "
                sqlOneri = sqlOneri & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case True
                sqlOneri = sqlOneri & vbCrLf & ",  P.idprogettorendiconto"
        End Select
        'ripeto gli stessi campi dopo un Order

        sqlOneri = sqlOneri & vbCrLf & " Order BY "
        sqlOneri = sqlOneri & vbCrLf & " GC.Ordine"
        sqlOneri = sqlOneri & vbCrLf & ", GC.IDMacro "
        sqlOneri = sqlOneri & vbCrLf & ", G.IdGruppi "
        sqlOneri = sqlOneri & vbCrLf & ", GC.Conto"
        sqlOneri = sqlOneri & vbCrLf & ", G.BudgetItem "
        sqlOneri = sqlOneri & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case True
                sqlOneri = sqlOneri & vbCrLf & ",  P.IdSedeCompetenza "
                sqlOneri = sqlOneri & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case True
                sqlOneri = sqlOneri & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        Return sqlOneri

    End Function


    ''' <summary>
    ''' Returns macro-4 rows dated in the period whose transaction is linked to a payment record in
    ''' the bustetesta or acquisti tables. Site, project, area and donor filters are the same as in
    ''' the other queries.
    ''' </summary>
    Private Function StringaQueryBuste() As String
        ' Overwrites the same module-level sql that StringaQueryCashIni returns.
        sql = StringaDare()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"


        ' Unlike StringaQueryOneri, there is no C.IV condition and no exclusion of the
        ' Id_contoDiffCambio accounts.
        sql = sql & vbCrLf & "  and  ( G.idmacro=4)"


        ' Four alternatives are joined by OR. A payment row whose bustetesta header carries the
        ' transaction number and local site matches. So does a BusteTestaPagamento row carrying
        ' them itself, and the same pair applies for acquisti through its header and through
        ' acquistipagamenti directly.
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " Exists"
        sql = sql & vbCrLf & " (SELECT   BT.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      bustetesta AS BT INNER JOIN"
        sql = sql & vbCrLf & "           BusteTestaPagamento AS BTP ON BT.IdBusta = BTP.IdBusta "
        sql = sql & vbCrLf & " where (BT.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (BT.IdSedeLocale =  P.IdSede))"
        sql = sql & vbCrLf & " OR Exists"
        sql = sql & vbCrLf & " (SELECT   BTP.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      "
        sql = sql & vbCrLf & "           BusteTestaPagamento AS BTP  "
        sql = sql & vbCrLf & " where (BTP.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (BTP.IdSedeLocale =  P.IdSede))"
        sql = sql & vbCrLf & " OR Exists"
        sql = sql & vbCrLf & " (SELECT   ACQ.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      acquisti AS ACQ INNER JOIN"
        sql = sql & vbCrLf & "           acquistipagamenti AS ACQP ON ACQ.IdAcquisto = ACQP.IdAcquisto "
        sql = sql & vbCrLf & " WHERE (ACQ.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (ACQ.IdSedelocale =  P.IdSede))"
        sql = sql & vbCrLf & " OR Exists"
        sql = sql & vbCrLf & " (SELECT   ACQP.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      "
        sql = sql & vbCrLf & "           acquistipagamenti AS ACQP  "
        sql = sql & vbCrLf & " WHERE (ACQP.NumeroTransazione =  P.NumeroTransazione) "
        ' Here acquistipagamenti is matched on IdSede, while the other three tables use their
        ' IdSedeLocale column.
        sql = sql & vbCrLf & " AND (ACQP.IdSede =  P.IdSede))"
        sql = sql & vbCrLf & " )"


        ' Same site precedence and Escluso rule as in the other two queries.
        If Not IsNt(C_sede) Then

            If Not IsNt(C_sede) And Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf Not IsNt(C_sede) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR" & " " & " P.idsedeamm= " & C_sede & "   " & ")"
            End If
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & " " & " Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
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
            sql = sql & vbCrLf & " and " & " "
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
        ' GC.Ordine and GC.IDMacro share one line, so a column inserted between them needs its own
        ' comma.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case True
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case True
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select
        'ripeto gli stessi campi dopo un Order

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case True
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case True
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
        End Select

        ' Returns the shared sql, which stays in the module after the call.
        StringaQueryBuste = sql

    End Function

End Module
