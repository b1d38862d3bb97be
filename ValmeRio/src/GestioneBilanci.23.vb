' Rebuilds the database view EstrazioneBilancioRpt that feeds a balance report. The Sub drops the
' view, builds a CREATE VIEW statement as text and runs it on the connection cn. The view is the
' UNION ALL of three grouped SELECTs over the ledger table named by NomeContabilità, each giving
' one net balance per area, account group and, where it applies, project, seat, donor and state.
' The first two sections share mastri 1 and 4 between projects above 10000001 and project 10000001
' or accounts in area 4 or 5. The third takes the other mastri, only for accounts that have an
' area. Filters come from the parameters and from state declared outside the Sub (Id_Area,
' Escluso, F_DataEsercizio, NomeContabilità), and each filter block is written out once per
' section, so a change to one must be copied to the other two.
Partial Module GestioneBilanci


    '-----------------------------------------------------------------------------------------
    'maschera di stampa ELABORAZIONI bilancio di esercizio pd.c AGENZIA
    '-----------------------------------------------------------------------------------------
    Public Sub StampaBilancioPdCAgenzia(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Double, ByRef Check2 As Integer, ByRef Check7 As Integer)


        ' These guards return before anything is dropped, so an existing EstrazioneBilancioRpt
        ' stays as it was. They run before the error handler is set, so an error raised inside
        ' IsNothing.IsNt reaches the caller.
        If IsNothing.IsNt(DataIni) = True Then Exit Sub
        If IsNothing.IsNt(DataFin) = True Then Exit Sub
        If IsNothing.IsNt(IsoValuta) = True Then Exit Sub
        ' Until the create any failing statement jumps to errGest, which resumes at the statement
        ' after it.
        On Error GoTo errGest

        Dim vSQLText As String
        ' Single quotes are doubled because both values are placed inside SQL string literals: a
        ' donor text with one apostrophe gets two, which the database reads back as one. The donor
        ' is also matched with LIKE, so % and _ in it act as wildcards.
        Dim DonorSql As String = Replace(C_Donor, "'", "''")
        Dim ValutaSql As String = Replace(IsoValuta, "'", "''")
        ' The view is dropped first so that Create view can reuse its name. If the drop raises an
        ' error, for instance because the view does not exist yet, the handler resumes at the next
        ' statement and the build goes on.
        vSQLText = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(vSQLText)

        ' Escluso is not declared in this Sub, so it is state shared with other code. It is reset
        ' on every call and is True only when Check1 is exactly 1. In all three sections it then
        ' selects the administrative-seat filters and adds the ESoloLocoRifatta condition.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        ' UNION matches columns by position. All three SELECTs must therefore add the same
        ' columns, optional ones included, in the same order and under the same conditions. UNION
        ' ALL keeps rows that are identical across sections.
        vSQLText = "Create view EstrazioneBilancioRpt as ("
        ' First section: mastri 1 and 4 for projects above 10000001, with one row per area,
        ' account group and project.
        vSQLText = vSQLText & vbCrLf & " SELECT  TOP (100) PERCENT "
        vSQLText = vSQLText & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        ' Inizio and Fine are written as quoted text through VB's default Date-to-String
        ' conversion, so their format follows the current culture. The date filters use
        ' StringaData instead.
        vSQLText = vSQLText & vbCrLf & "'" & DataIni & "' as Inizio , "
        vSQLText = vSQLText & vbCrLf & "'" & DataFin & "' as Fine , "
        ' Id_Area is also state declared outside this Sub. When it is set, it is written as a
        ' constant column and left out of the GROUP BY. Otherwise each row takes its project's
        ' area from AreaBilProgetti, or null when the project has no area.
        If IsNothing.IsNt(Id_Area) = False Then
            vSQLText = vSQLText & Id_Area & " as IdAreaBil, "
        Else
            vSQLText = vSQLText & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Ordine, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.IDMacro, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro as IdMacroCee,"
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Natura, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Gruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Sottogruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Dettagli, "
        ' The net balance is deposits minus withdrawals, summed over all matching ledger rows and
        ' cast to two decimals. For example, deposits of 150.00 and withdrawals of 40.25 give a
        ' Saldo of 109.75.
        vSQLText = vSQLText & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        vSQLText = vSQLText & vbCrLf & ", P.idprogettorendiconto"
        ' Id_Sede, Donor and IdStato copy the filter values onto every row as constants. Only
        ' idsedecompetenza is a real column, and it is grouped whenever C_Sede is set.
        If IsNothing.IsNt(C_Sede) = False Then vSQLText = vSQLText & vbCrLf & ", P.idsedecompetenza"
        If IsNothing.IsNt(C_Sede) = False Then vSQLText = vSQLText & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If IsNothing.IsNt(C_Donor) = False Then vSQLText = vSQLText & vbCrLf & ", " & "'" & DonorSql & "' as Donor"
        If IsNothing.IsNt(C_Stato) = False Then vSQLText = vSQLText & vbCrLf & ", " & C_Stato & " as IdStato"
        ' idgroup and conto come from the left-joined GruppiCogeRiclCee and are null for a group
        ' with no matching row there.
        vSQLText = vSQLText & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        vSQLText = vSQLText & vbCrLf & " FROM "
        ' This is a nested join: OrdineBilancio is joined to gruppicoge on the macro id first, and
        ' the result is joined to conti on the account's group. An account whose group has no
        ' OrdineBilancio row drops out of every section.
        vSQLText = vSQLText & vbCrLf & "        conti INNER JOIN"
        vSQLText = vSQLText & vbCrLf & "        OrdineBilancio INNER JOIN"
        vSQLText = vSQLText & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        vSQLText = vSQLText & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità supplies the ledger table name, aliased P. All three sections and their
        ' EXISTS subqueries read this same table.
        vSQLText = vSQLText & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' The left joins keep ledger rows whose project has no area. Without Id_Area those rows
        ' group under a null IdAreaBil. A project listed under several areas yields one copy of
        ' each ledger row per area.
        vSQLText = vSQLText & vbCrLf & "        LEFT JOIN  AreaBilProgetti "

        vSQLText = vSQLText & vbCrLf & "        ON  P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        vSQLText = vSQLText & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        vSQLText = vSQLText & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        vSQLText = vSQLText & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        vSQLText = vSQLText & vbCrLf & " WHERE "
        vSQLText = vSQLText & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' The test is strictly greater, so project 10000001 itself is left to the second section.
        vSQLText = vSQLText & vbCrLf & "( P.idprogettorendiconto > 10000001) and "


        ' Both bounds are inclusive and formatted by StringaData. Mastri 1 and 4 therefore show
        ' only movements within DataIni..DataFin, while the third section can start earlier.
        vSQLText = vSQLText & vbCrLf & " P.DataTransazione Between "

        vSQLText = vSQLText & StringaData(DataIni)

        vSQLText = vSQLText & vbCrLf & " And "

        vSQLText = vSQLText & StringaData(DataFin)

        ' Accounts in area 4 or 5 are excluded here because the second section takes them for any
        ' project. This keeps any ledger row from being counted in both sections.
        vSQLText = vSQLText & vbCrLf & " and not ( EXISTS"
        vSQLText = vSQLText & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        vSQLText = vSQLText & vbCrLf & " " & " WHERE"
        vSQLText = vSQLText & vbCrLf & " ABO.idconto =  P.IdConto"
        vSQLText = vSQLText & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        vSQLText = vSQLText & vbCrLf & " ))  "


        ' A state in C_Stato takes precedence over C_Sede for seat filtering. SediBilAmm is used
        ' when Check7 is 0 and Escluso is False; otherwise SediBilSoloAmm is used. Either way the
        ' returned text is placed after " and ". The inner IsNt checks repeat the outer one.
        If IsNothing.IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    vSQLText = vSQLText & vbCrLf & " and " & ""
                    vSQLText = vSQLText & vbCrLf & StringaUtile
                End If
            Else
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    vSQLText = vSQLText & vbCrLf & " and " & ""
                    vSQLText = vSQLText & vbCrLf & StringaUtile
                End If
            End If

        Else
            ' With no state, a set C_Sede filters by seat in one of two ways. If Escluso is set or
            ' Check7 is 1, only the administrative seat idsedeamm is matched. Otherwise the
            ' competence seat is matched, optionally widened by Check2. Example: C_Sede 12 with
            ' Check2 0 gives "and ( P.idsedecompetenza= 12 Or P.idsedeamm= 12 )".
            If IsNothing.IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then

                    vSQLText = vSQLText & vbCrLf & " and ("
                    vSQLText = vSQLText & vbCrLf & " P.idsedeamm= " & C_Sede
                    vSQLText = vSQLText & vbCrLf & "  " & " )"

                Else


                    vSQLText = vSQLText & vbCrLf & " and ("
                    vSQLText = vSQLText & vbCrLf & " P.idsedecompetenza= " & C_Sede

                    ' When Check2 is 1, only the competence seat is kept. Any other value also
                    ' admits rows that the seat administers.
                    If Check2 <> 1 Then
                        vSQLText = vSQLText & vbCrLf & " " & " Or "
                        vSQLText = vSQLText & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If

                    vSQLText = vSQLText & vbCrLf & "  " & " )"

                End If
            End If
        End If

        ' The returned text is appended with no " and " before it, so it has to carry its own
        ' leading connector.
        If Escluso = True Then
            vSQLText = vSQLText & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        ' Lines are matched to their transaction by NumeroTransazione together with idsede. With
        ' Check3 = 1, only transactions that have some line on the account returned by
        ' Id_contoApertura are kept. Otherwise, any transaction with a line on either closing
        ' account is dropped entirely.
        If Check3 = 1 Then
            vSQLText = vSQLText & vbCrLf & " and ( EXISTS"
            vSQLText = vSQLText & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            vSQLText = vSQLText & vbCrLf & " " & " WHERE"
            vSQLText = vSQLText & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            vSQLText = vSQLText & vbCrLf & " and B.idsede =  P.idsede"
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
            vSQLText = vSQLText & vbCrLf & " )))  "
        Else
            vSQLText = vSQLText & vbCrLf & " and (NOT EXISTS"
            vSQLText = vSQLText & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            vSQLText = vSQLText & vbCrLf & " " & " WHERE"
            vSQLText = vSQLText & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            vSQLText = vSQLText & vbCrLf & " and B.idsede =  P.idsede"
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
            vSQLText = vSQLText & vbCrLf & " or"
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
            vSQLText = vSQLText & vbCrLf & " )))  "
        End If

        ' C_Progetto is a Double joined in by VB's default conversion. A whole id such as 10000123
        ' therefore appears without decimals.
        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            vSQLText = vSQLText & vbCrLf & "  " & " )"
        End If


        ' The EXISTS keeps projects listed under Id_Area. The extra condition on the joined
        ' AreaBilProgetti row also keeps only that area's join row. So a project in areas 2 and 3,
        ' run with Id_Area 2, is summed once instead of twice.
        If IsNothing.IsNt(Id_Area) = False Then
            vSQLText = vSQLText & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            vSQLText = vSQLText & vbCrLf & " where IdAreaBil =" & Id_Area
            vSQLText = vSQLText & vbCrLf & " and  "
            vSQLText = vSQLText & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            vSQLText = vSQLText & vbCrLf & " " & " ) "
            vSQLText = vSQLText & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' The project's financier name must match the donor pattern. The comparison runs through
        ' the project row, so ledger rows whose project is missing from progetti are dropped.
        If IsNothing.IsNt(C_Donor) = False Then
            vSQLText = vSQLText & vbCrLf & " and ( EXISTS"
            vSQLText = vSQLText & vbCrLf & "  " & " (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            vSQLText = vSQLText & vbCrLf & "   " & " WHERE"
            vSQLText = vSQLText & vbCrLf & "       " & "(PR.id=  P.idprogettorendiconto)"
            vSQLText = vSQLText & vbCrLf & "       " & "and ("
            vSQLText = vSQLText & vbCrLf & "      " & "  FN.finanziatore like '" & DonorSql & "'"
            vSQLText = vSQLText & vbCrLf & "  " & " )))  "
        End If


        ' GROUP BY must list every selected column that is neither aggregated nor constant. When
        ' Id_Area is set the area is a constant, so nothing is added for it.
        vSQLText = vSQLText & vbCrLf & " GROUP BY "
        If IsNothing.IsNt(Id_Area) = False Then
        Else
            vSQLText = vSQLText & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Ordine, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.IDMacro, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Natura, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Gruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Sottogruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.BudgetItem, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Dettagli "
        vSQLText = vSQLText & vbCrLf & ", P.idprogettorendiconto"
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idsedecompetenza"
        End If
        vSQLText = vSQLText & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        ' Groups whose net balance is exactly zero are dropped. For example, deposits of 50 and
        ' withdrawals of 50 give no row.
        vSQLText = vSQLText & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' Second section: general balances from project 10000001 in mastri 1 and 4, plus any
        ' account of those mastri in area 4 or 5 whatever its project.
        vSQLText = vSQLText & vbCrLf & " UNION ALL SELECT  TOP (100) PERCENT "
        vSQLText = vSQLText & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        vSQLText = vSQLText & vbCrLf & "'" & DataIni & "' as Inizio , "
        vSQLText = vSQLText & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNothing.IsNt(Id_Area) = False Then
            vSQLText = vSQLText & Id_Area & " as IdAreaBil, "
        Else
            ' Here the area comes from the account's AreaBilOng entry, not from the project as in
            ' the first section.
            vSQLText = vSQLText & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Ordine, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.IDMacro, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro as IdMacroCee, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Natura, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Gruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Sottogruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Dettagli, "
        vSQLText = vSQLText & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        ' Without a project filter, every row reports project 10000001 and the project is not
        ' grouped. Balances of area 4 and 5 accounts on different projects are then merged into
        ' one row per area and account group.
        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idprogettorendiconto"
        Else
            vSQLText = vSQLText & vbCrLf & ", 10000001 as idprogettorendiconto"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNothing.IsNt(C_Donor) = False Then
            vSQLText = vSQLText & vbCrLf & ", " & "'" & DonorSql & "' as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            vSQLText = vSQLText & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        vSQLText = vSQLText & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        vSQLText = vSQLText & vbCrLf & " FROM "
        vSQLText = vSQLText & vbCrLf & "        conti INNER JOIN"
        vSQLText = vSQLText & vbCrLf & "        OrdineBilancio INNER JOIN"
        vSQLText = vSQLText & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        vSQLText = vSQLText & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        vSQLText = vSQLText & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' In this nested left join, AreaBilOng joined with AreeBilanci is attached to the ledger
        ' row by account. Accounts with no area therefore stay in, with a null IdAreaBil.
        vSQLText = vSQLText & vbCrLf & "        LEFT JOIN  AreaBilOng "
        vSQLText = vSQLText & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        vSQLText = vSQLText & vbCrLf & "           ON  P.IDConto = AreaBilOng.IdConto"
        ' The area test goes into the ON clause rather than the WHERE. Accounts without an entry
        ' for Id_Area are therefore kept, not dropped, and an account listed in other areas is not
        ' repeated for them.
        If IsNothing.IsNt(Id_Area) = False Then vSQLText = vSQLText & " AND AreaBilOng.IdAreaBil = " & Id_Area
        vSQLText = vSQLText & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        vSQLText = vSQLText & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        vSQLText = vSQLText & vbCrLf & " WHERE "

        ' The WHERE accepts two branches. The first is mastro 1 or 4 on project 10000001. The
        ' second is mastro 1 or 4 on an account in area 4 or 5, for any project. Projects below
        ' 10000001 reach the view only through that second branch.
        vSQLText = vSQLText & vbCrLf & " ( "

        vSQLText = vSQLText & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "


        vSQLText = vSQLText & vbCrLf & " ( P.idprogettorendiconto = 10000001) ) "

        vSQLText = vSQLText & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        vSQLText = vSQLText & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        vSQLText = vSQLText & vbCrLf & "      WHERE"
        vSQLText = vSQLText & vbCrLf & "      ABO.idconto =  P.IdConto"
        vSQLText = vSQLText & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        vSQLText = vSQLText & vbCrLf & "  ))  "

        vSQLText = vSQLText & vbCrLf & " ) and  "

        vSQLText = vSQLText & vbCrLf & " P.DataTransazione Between "

        vSQLText = vSQLText & StringaData(DataIni)

        vSQLText = vSQLText & vbCrLf & " And "

        vSQLText = vSQLText & StringaData(DataFin)

        ' These are the same state and seat rules as in the first section. Both sections must
        ' filter identically for their rows to describe the same seats.
        If IsNothing.IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    vSQLText = vSQLText & vbCrLf & " and " & ""
                    vSQLText = vSQLText & vbCrLf & StringaUtile
                End If
            Else
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    vSQLText = vSQLText & vbCrLf & " and " & ""
                    vSQLText = vSQLText & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNothing.IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then

                    vSQLText = vSQLText & vbCrLf & " and ("
                    vSQLText = vSQLText & vbCrLf & " P.idsedeamm= " & C_Sede
                    vSQLText = vSQLText & vbCrLf & "  " & " )"

                Else


                    vSQLText = vSQLText & vbCrLf & " and ("
                    vSQLText = vSQLText & vbCrLf & " P.idsedecompetenza= " & C_Sede

                    If Check2 <> 1 Then
                        vSQLText = vSQLText & vbCrLf & " " & " Or "
                        vSQLText = vSQLText & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If

                    vSQLText = vSQLText & vbCrLf & "  " & " )"

                End If
            End If
        End If

        ' As in the first section, the appended text must bring its own connector.
        If Escluso = True Then
            vSQLText = vSQLText & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If


        ' This is the same opening/closing transaction test as in the first section, again matched
        ' on NumeroTransazione and idsede.
        If Check3 = 1 Then
            vSQLText = vSQLText & vbCrLf & " and ( EXISTS"
            vSQLText = vSQLText & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            vSQLText = vSQLText & vbCrLf & " " & " WHERE"
            vSQLText = vSQLText & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            vSQLText = vSQLText & vbCrLf & " and B.idsede =  P.idsede"
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
            vSQLText = vSQLText & vbCrLf & " )))  "
        Else
            vSQLText = vSQLText & vbCrLf & " and (NOT EXISTS"
            vSQLText = vSQLText & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            vSQLText = vSQLText & vbCrLf & " " & " WHERE"
            vSQLText = vSQLText & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            vSQLText = vSQLText & vbCrLf & " and B.idsede =  P.idsede"
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
            vSQLText = vSQLText & vbCrLf & " or"
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
            vSQLText = vSQLText & vbCrLf & " )))  "
        End If

        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            vSQLText = vSQLText & vbCrLf & "  " & " )"
        End If


        ' AreaBilProgetti is not joined here, so only the EXISTS applies. Each ledger row's own
        ' project must be listed under Id_Area, and that includes rows on project 10000001.
        If IsNothing.IsNt(Id_Area) = False Then
            vSQLText = vSQLText & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            vSQLText = vSQLText & vbCrLf & " where IdAreaBil =" & Id_Area
            vSQLText = vSQLText & vbCrLf & " and  "
            vSQLText = vSQLText & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            vSQLText = vSQLText & vbCrLf & " " & " ) "
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            vSQLText = vSQLText & vbCrLf & " and ( EXISTS"
            vSQLText = vSQLText & vbCrLf & "  " & " (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            vSQLText = vSQLText & vbCrLf & "   " & " WHERE"
            vSQLText = vSQLText & vbCrLf & "       " & "(PR.id=  P.idprogettorendiconto)"
            vSQLText = vSQLText & vbCrLf & "       " & "and ("
            vSQLText = vSQLText & vbCrLf & "      " & "  FN.finanziatore like '" & DonorSql & "'"
            vSQLText = vSQLText & vbCrLf & "  " & " )))  "
        End If


        ' The area column is grouped only when it is not the Id_Area constant, following the same
        ' rule as the first section.
        vSQLText = vSQLText & vbCrLf & " GROUP BY "
        If IsNothing.IsNt(Id_Area) = False Then
        Else
            vSQLText = vSQLText & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Ordine, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.IDMacro, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Natura, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Gruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Sottogruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.BudgetItem, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Dettagli "
        ' The project is grouped only when it is selected as a column. When the constant 10000001
        ' is selected instead, every project's rows are summed together.
        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idsedecompetenza"
        End If
        vSQLText = vSQLText & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        vSQLText = vSQLText & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' Third section: the other mastri (2, 3 and above 4), only for accounts that have an area,
        ' over a range that may begin before DataIni.
        vSQLText = vSQLText & vbCrLf & "  UNION ALL SELECT  TOP (100) PERCENT "
        vSQLText = vSQLText & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        vSQLText = vSQLText & vbCrLf & "'" & DataIni & "' as Inizio , "
        vSQLText = vSQLText & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNothing.IsNt(Id_Area) = False Then
            vSQLText = vSQLText & Id_Area & " as IdAreaBil, "
        Else
            ' The area is read from AreeBilanci, which the inner join below makes non-null.
            vSQLText = vSQLText & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Ordine, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.IDMacro, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro as IdMacroCee, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Natura, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Gruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Sottogruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Dettagli, "
        vSQLText = vSQLText & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idprogettorendiconto"
        Else
            vSQLText = vSQLText & vbCrLf & ", 10000001 as idprogettorendiconto"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNothing.IsNt(C_Donor) = False Then
            vSQLText = vSQLText & vbCrLf & ", " & "'" & DonorSql & "' as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            vSQLText = vSQLText & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        vSQLText = vSQLText & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        vSQLText = vSQLText & vbCrLf & " FROM "
        vSQLText = vSQLText & vbCrLf & "        conti INNER JOIN"
        vSQLText = vSQLText & vbCrLf & "        OrdineBilancio INNER JOIN"
        vSQLText = vSQLText & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        vSQLText = vSQLText & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        vSQLText = vSQLText & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' These inner joins, unlike the left joins of the second section, keep only accounts
        ' listed in AreaBilOng whose area exists in AreeBilanci. Without Id_Area, an account in
        ' two areas gives one row under each area.
        vSQLText = vSQLText & vbCrLf & "        INNER JOIN  AreaBilOng "
        vSQLText = vSQLText & vbCrLf & "        INNER JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        vSQLText = vSQLText & vbCrLf & "           ON  P.IDConto = AreaBilOng.IdConto"
        ' With Id_Area set the area is not grouped, so an account listed under several areas is joined once.
        If IsNothing.IsNt(Id_Area) = False Then vSQLText = vSQLText & " AND AreaBilOng.idAutonumber = (SELECT MIN(X.idAutonumber) FROM AreaBilOng X INNER JOIN AreeBilanci Y ON X.IdAreaBil = Y.IdAreaBil WHERE X.IdConto = P.IDConto)"
        vSQLText = vSQLText & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        vSQLText = vSQLText & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        vSQLText = vSQLText & vbCrLf & " WHERE "
        ' Mastro values 1, 4 and anything below 1 are left out, since mastri 1 and 4 belong to the
        ' first two sections.
        vSQLText = vSQLText & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        vSQLText = vSQLText & vbCrLf & " ( P.DataTransazione BETWEEN "

        ' Only the years are compared. If DataIni falls in a year before that of F_DataEsercizio,
        ' the range starts at DataIni. Otherwise it starts at F_DataEsercizio, even if DataIni
        ' comes later in that same year, so a run from mid-year still sums these mastri from
        ' F_DataEsercizio onward.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            vSQLText = vSQLText & StringaData(DataIni)
        Else
            vSQLText = vSQLText & StringaData(F_DataEsercizio)
        End If
        ' The end bound is always DataFin, as in the other two sections.
        vSQLText = vSQLText & vbCrLf & " AND " & StringaData(DataFin)
        vSQLText = vSQLText & vbCrLf & " )"

        ' These are the same state and seat rules as in the first two sections.
        If IsNothing.IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    vSQLText = vSQLText & vbCrLf & " and " & ""
                    vSQLText = vSQLText & vbCrLf & StringaUtile
                End If

            Else
                If IsNothing.IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    vSQLText = vSQLText & vbCrLf & " and " & ""
                    vSQLText = vSQLText & vbCrLf & StringaUtile
                End If
            End If
        Else

            If IsNothing.IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then

                    vSQLText = vSQLText & vbCrLf & " and ("
                    vSQLText = vSQLText & vbCrLf & " P.idsedeamm= " & C_Sede
                    vSQLText = vSQLText & vbCrLf & "  " & " )"

                Else


                    vSQLText = vSQLText & vbCrLf & " and ("
                    vSQLText = vSQLText & vbCrLf & " P.idsedecompetenza= " & C_Sede

                    If Check2 <> 1 Then
                        vSQLText = vSQLText & vbCrLf & " " & " Or "
                        vSQLText = vSQLText & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If

                    vSQLText = vSQLText & vbCrLf & "  " & " )"


                End If
            End If
        End If

        ' The appended text needs its own connector here too.
        If Escluso = True Then
            vSQLText = vSQLText & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If



        ' This is the same opening/closing transaction test used in the other sections.
        If Check3 = 1 Then
            vSQLText = vSQLText & vbCrLf & " and ( EXISTS"
            vSQLText = vSQLText & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            vSQLText = vSQLText & vbCrLf & " " & " WHERE"
            vSQLText = vSQLText & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            vSQLText = vSQLText & vbCrLf & " and B.idsede =  P.idsede"
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
            vSQLText = vSQLText & vbCrLf & " )))  "
        Else
            vSQLText = vSQLText & vbCrLf & " and (NOT EXISTS"
            vSQLText = vSQLText & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            vSQLText = vSQLText & vbCrLf & " " & " WHERE"
            vSQLText = vSQLText & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            vSQLText = vSQLText & vbCrLf & " and B.idsede =  P.idsede"
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
            vSQLText = vSQLText & vbCrLf & " or"
            vSQLText = vSQLText & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
            vSQLText = vSQLText & vbCrLf & " )))  "
        End If

        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & " and ("
            vSQLText = vSQLText & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            vSQLText = vSQLText & vbCrLf & "  " & " )"
        End If


        ' This is the same project-in-area EXISTS as in the second section, with no join row to
        ' restrict. The MIN subquery above handles duplicate area entries instead.
        If IsNothing.IsNt(Id_Area) = False Then
            vSQLText = vSQLText & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            vSQLText = vSQLText & vbCrLf & " where IdAreaBil =" & Id_Area
            vSQLText = vSQLText & vbCrLf & " and  "
            vSQLText = vSQLText & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            vSQLText = vSQLText & vbCrLf & " " & " ) "
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            vSQLText = vSQLText & vbCrLf & " and ( EXISTS"
            vSQLText = vSQLText & vbCrLf & "  " & " (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            vSQLText = vSQLText & vbCrLf & "   " & " WHERE"
            vSQLText = vSQLText & vbCrLf & "       " & "(PR.id=  P.idprogettorendiconto)"
            vSQLText = vSQLText & vbCrLf & "       " & "and ("
            vSQLText = vSQLText & vbCrLf & "      " & "  FN.finanziatore like '" & DonorSql & "'"
            vSQLText = vSQLText & vbCrLf & "  " & " )))  "
        End If


        ' As in the other sections, the area is grouped only when it is not the Id_Area constant.
        vSQLText = vSQLText & vbCrLf & " GROUP BY "
        If IsNothing.IsNt(Id_Area) = False Then
        Else
            vSQLText = vSQLText & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Ordine, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.IDMacro, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro, "
        vSQLText = vSQLText & vbCrLf & " OrdineBilancio.Natura, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Gruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Sottogruppi, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.BudgetItem, "
        vSQLText = vSQLText & vbCrLf & " gruppicoge.Dettagli "
        ' The project is grouped only when it is selected, matching the SELECT of this section.
        If IsNothing.IsNt(C_Progetto) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            vSQLText = vSQLText & vbCrLf & ", P.idsedecompetenza"
        End If
        vSQLText = vSQLText & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        vSQLText = vSQLText & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "
        ' This closes the parenthesis opened after "as" in Create view.
        vSQLText = vSQLText & vbCrLf & " ) "

        ' From here on, errors are no longer resumed but propagate.
        On Error GoTo 0
        ' Creates the view. A failure here reaches the caller, as the old view was already dropped.
        cn.Execute(vSQLText)
        ' Exit Sub keeps normal flow from falling into errGest, where Resume Next without a
        ' pending error would itself raise an error.
        Exit Sub

errGest:
        ' Execution continues at the statement after the one that failed. If a helper call in the
        ' building code fails, its fragment is missing from the text that is run later.
        Resume Next

    End Sub

End Module
