' Rebuilds the database view EstrazioneBilancioRpt: it drops any existing view, builds a CREATE
' VIEW statement as one string, and runs it on the shared connection cn. The view is the UNION ALL
' of three grouped SELECTs over the ledger table named by NomeContabilità (alias P). The first
' takes masters 1 or 4 on projects above 10000001. The second takes project 10000001 or accounts
' mapped to areas 4 or 5. The third takes masters 2 or 3 on accounts mapped in AreaBilOng. Every
' branch applies the same optional columns and the same site, state, opening/closing, project,
' area and donor filters, driven by the arguments and the shared Id_Area, so a column added to one
' SELECT must be added to all three, in the same position and under the same condition.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Builds the whole view text and replaces the view. A Double argument counts as absent when
    ''' IsNt reports it so, and its filter and column are then left out. Check1 = 1 turns on the
    ''' Escluso mode, Check2 = 1 narrows the site test, Check3 = 1 switches from excluding closing
    ''' transactions to keeping only opening ones, and Check7 = 1 forces administrative-site
    ''' matching. No argument is written back despite ByRef.
    ''' </summary>
    Public Sub StampaBilancioCompattoPdCAgenzia(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Double, ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' A missing start date, end date or currency leaves the existing view untouched, because
        ' these checks run before the drop.
        If IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNt(DataFin) Then
            Exit Sub
        End If
        If IsNt(IsoValuta) Then
            Exit Sub
        End If
        ' Only the drop is covered by this handler. When the view does not exist yet, the drop
        ' fails and Resume Next skips to the following statement, so the first run works.
        On Error GoTo errore
        Dim Sql As String
        Dim sqlDrop As String

        sqlDrop = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(sqlDrop)
        ' Turns trapping off again so that failures while building or creating the view are not
        ' silently skipped.
        On Error GoTo 0

        ' Escluso is set here and read by all three branches; it picks the administrative-site
        ' filters and appends the ESoloLocoRifatta fragment.
        Escluso = False
        If Check1 = 1 Then
            Escluso = True
        End If

        Sql = "Create view EstrazioneBilancioRpt as ("

        Sql = Sql + vbCrLf + " SELECT  TOP (100) PERCENT "
        ' Doubling apostrophes keeps the currency code a valid SQL string literal, for example
        ' "O'X" becomes 'O''X'.
        Sql = Sql + vbCrLf + "'" + Replace(IsoValuta, "'", "''") + "' as IsoValuta , "
        ' Concatenating a Date with & uses VB's culture-dependent text form, so the Inizio and
        ' Fine columns hold text, unlike the filters, which go through StringaData.
        Sql = Sql + vbCrLf + "'" & DataIni & "' as Inizio , "
        Sql = Sql + vbCrLf + "'" & DataFin & "' as Fine , "


        ' With an area given, the view reports it as a literal column and the GROUP BY below
        ' leaves it out. Otherwise it takes the project's area from the LEFT JOIN and must be
        ' grouped.
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql + vbCrLf + " AreaBilProgetti.IdAreaBil, "
        End If


        Sql = Sql + vbCrLf + " OrdineBilancio.Ordine, "
        Sql = Sql + vbCrLf + " OrdineBilancio.IDMacro, "
        Sql = Sql + vbCrLf + " gruppicoge.IdGruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idmacroconticoge  as IdMacroCee,"


        Sql = Sql + vbCrLf + " OrdineBilancio.Natura, "
        ' Gruppi, Sottogruppi and Dettagli all carry the same reclassified account name; only the
        ' aliases differ.
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Gruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Sottogruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idcodice  as  Contoreport, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Dettagli, "
        ' Balance is deposits minus withdrawals per group. For example, a 150.00 deposit and a
        ' 40.25 withdrawal give 109.75, rounded to two decimals by the cast.
        Sql = Sql + vbCrLf + " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        ' The first branch always keeps the real project id, so every project above the threshold
        ' gets its own rows.
        Sql = Sql + vbCrLf + ", P.idprogettorendiconto"
        ' The competence site column is added whenever a site is given, and the same condition
        ' decides whether it is grouped below, which keeps SELECT and GROUP BY in step.
        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", P.idsedecompetenza"
        End If

        If IsNt(C_Sede) = False Then
            ' Id_Sede, Donor and IdStato are constants echoing the filter values, so they need no
            ' GROUP BY entry.
            Sql = Sql + vbCrLf + ", " & C_Sede & " as Id_Sede"
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql + vbCrLf + ", '" + Replace(C_Donor, "'", "''") + "' as Donor"
        End If

        If IsNt(C_Stato) = False Then
            Sql = Sql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If
        Sql = Sql + vbCrLf + ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        Sql = Sql + vbCrLf + " FROM "
        ' Nested join syntax: OrdineBilancio is joined to gruppicoge first, and the outer ON then
        ' links that pair to conti.
        Sql = Sql + vbCrLf + "        conti INNER JOIN"
        Sql = Sql + vbCrLf + "        OrdineBilancio INNER JOIN"
        Sql = Sql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name is spliced in unquoted. Every filter fragment, including those
        ' from SediBilAmm and ESoloLocoRifatta, refers to it through the alias P.
        Sql = Sql + vbCrLf + "        INNER JOIN " + NomeContabilità + " AS P  ON  conti.IdConto =  P.IDConto "
        ' LEFT JOIN keeps postings whose project has no area row; their IdAreaBil is NULL rather
        ' than the posting being lost.
        Sql = Sql + vbCrLf + "        LEFT JOIN  AreaBilProgetti "
        Sql = Sql + vbCrLf + "        ON  P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        Sql = Sql + vbCrLf + "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        Sql = Sql + vbCrLf + "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql + vbCrLf + "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql + vbCrLf + " WHERE "
        Sql = Sql + vbCrLf + " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' The comparison is strictly greater, so project 10000001 itself falls to the second
        ' branch and not to this one.
        Sql = Sql + vbCrLf + "( P.idprogettorendiconto > 10000001) and "
        Sql = Sql + vbCrLf + " P.DataTransazione Between "
        ' BETWEEN includes both end dates.
        Sql = Sql + StringaData(DataIni)
        Sql = Sql + vbCrLf + " And "
        Sql = Sql + StringaData(DataFin)

        ' Accounts mapped to area 4 or 5 are removed here and picked up by the second branch's OR
        ' EXISTS test on the same subquery. A matching posting is therefore counted in one of the
        ' two branches and not both.
        Sql = Sql + vbCrLf + " and not ( EXISTS"
        Sql = Sql + vbCrLf + " (SELECT  idconto FROM  AreaBilOng ABO "
        Sql = Sql + vbCrLf + "  WHERE"
        Sql = Sql + vbCrLf + " ABO.idconto =  P.IdConto"
        Sql = Sql + vbCrLf + " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Sql = Sql + vbCrLf + " ))  "

        ' Site filter choice, repeated identically in each branch. With a state given, SediBilAmm
        ' is used only when Check7 = 0 and Escluso is off, and SediBilSoloAmm otherwise. Without a
        ' state, a site is matched on idsedeamm alone when Escluso or Check7 = 1. In the remaining
        ' case it is matched on competence site OR administrative site, and Check2 = 1 drops the
        ' OR. Example: C_Sede 7 with all checks 0 gives (P.idsedecompetenza= 7 Or P.idsedeamm= 7).
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    ' The returned text is placed after AND and qualified by the alias passed in,
                    ' so it has to be a complete condition over P.
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql = Sql + vbCrLf + " and "
                    Sql = Sql + vbCrLf + StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql = Sql + vbCrLf + " and "
                    Sql = Sql + vbCrLf + StringaUtile
                End If
            End If

        Else
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql + vbCrLf + " and ("
                    Sql = Sql + vbCrLf + " P.idsedeamm= " & C_Sede
                    Sql = Sql + vbCrLf + "   )"
                Else
                    Sql = Sql + vbCrLf + " and ("
                    Sql = Sql + vbCrLf + " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql + vbCrLf + "  Or "
                        Sql = Sql + vbCrLf + " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql + vbCrLf + "   )"
                End If
            End If
        End If

        ' The fragment is appended with no connector added here, so it carries its own leading
        ' operator.
        If Escluso = True Then
            Sql = Sql + ESoloLocoRifatta(C_Sede)
        End If


        ' Transactions are matched by number and site together. Check3 = 1 keeps only postings
        ' whose transaction includes a line on the opening account. Otherwise, postings whose
        ' transaction includes a line on either closing account are excluded.
        If Check3 = 1 Then
            Sql = Sql + vbCrLf + " and ( EXISTS"
            Sql = Sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
            Sql = Sql + vbCrLf + "  WHERE"
            Sql = Sql + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql + vbCrLf + " and B.idsede =  P.idsede"
            Sql = Sql + vbCrLf + " and ("
            ' The account ids are fetched once while the string is built and written into the view
            ' as literal numbers.
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoApertura()
            Sql = Sql + vbCrLf + " )))  "
        Else
            Sql = Sql + vbCrLf + " and (NOT EXISTS"
            Sql = Sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
            Sql = Sql + vbCrLf + "  WHERE"
            Sql = Sql + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql + vbCrLf + " and B.idsede =  P.idsede"
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql + vbCrLf + " or"
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql + vbCrLf + " )))  "
        End If

        ' The project id is a Double turned into text by &, so a whole-number id prints without a
        ' decimal part.
        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql + vbCrLf + "   )"
        End If


        'FINE -----------------------------
        If IsNt(Id_Area) = False Then
            ' The EXISTS test requires the project to be in the requested area. The direct
            ' comparison that follows also filters the LEFT-joined row, so postings whose project
            ' has no area row drop out here.
            Sql = Sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql + vbCrLf + " where IdAreaBil =" & Id_Area
            Sql = Sql + vbCrLf + " and  "
            Sql = Sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql + vbCrLf + "  ) "
            Sql = Sql + vbCrLf + " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' LIKE treats % and _ in the donor text as wildcards, so one value can match several
        ' financiers. Apostrophes are doubled as for the currency.
        If IsNt(C_Donor) = False Then
            Sql = Sql + vbCrLf + " and ( EXISTS"
            Sql = Sql + vbCrLf + "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql + vbCrLf + "    WHERE"
            Sql = Sql + vbCrLf + "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql + vbCrLf + "       and ("
            Sql = Sql + vbCrLf + "        FN.finanziatore like '" + Replace(C_Donor, "'", "''") + "'"
            Sql = Sql + vbCrLf + "   )))  "
        End If

        ' Every non-aggregate, non-literal selected column must be listed. When Id_Area is set,
        ' its column is a literal, so the empty branch adds nothing.
        Sql = Sql + vbCrLf + " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql + vbCrLf + " AreaBilProgetti.IdAreaBil, "
        End If
        Sql = Sql + vbCrLf + " OrdineBilancio.Ordine, "
        Sql = Sql + vbCrLf + " OrdineBilancio.IDMacro, "
        Sql = Sql + vbCrLf + " gruppicoge.IdGruppi, gruppicogericlcee.idmacroconticoge,"
        Sql = Sql + vbCrLf + " OrdineBilancio.Natura, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idcodice "
        Sql = Sql + vbCrLf + ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", P.idsedecompetenza"
        End If
        Sql = Sql + vbCrLf + ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        ' Groups that net to zero are dropped. For example, a 100 deposit and a 100 withdrawal on
        ' the same group give no row.
        Sql = Sql + vbCrLf + " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' UNION ALL keeps rows that match in every column. Two branches that yield the same
        ' grouping keys and the same Saldo therefore both show up.
        Sql = Sql + vbCrLf + " UNION ALL SELECT  TOP (100) PERCENT "
        ' Second branch: same column list, but the area comes from the account mapping in
        ' AreaBilOng instead of the project.
        Sql = Sql + vbCrLf + "'" + Replace(IsoValuta, "'", "''") + "' as IsoValuta , "
        Sql = Sql + vbCrLf + "'" & DataIni & "' as Inizio , "
        Sql = Sql + vbCrLf + "'" & DataFin & "' as Fine , "


        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql + vbCrLf + " AreaBilOng.IdAreaBil, "
        End If

        Sql = Sql + vbCrLf + " OrdineBilancio.Ordine, "
        Sql = Sql + vbCrLf + " OrdineBilancio.IDMacro, "
        Sql = Sql + vbCrLf + " gruppicoge.IdGruppi, gruppicogericlcee.idmacroconticoge  as IdMacroCee,"
        Sql = Sql + vbCrLf + " OrdineBilancio.Natura, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Gruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Sottogruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idcodice  as  Contoreport, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Dettagli, "
        Sql = Sql + vbCrLf + " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        ' Without a project filter, this branch reports every row under 10000001, and the GROUP BY
        ' below omits the project. Postings of projects A and B on the same account group
        ' therefore merge into one row.
        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + ", P.idprogettorendiconto"
        Else
            Sql = Sql + vbCrLf + ", 10000001 as idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", P.idsedecompetenza"
        End If

        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", " & C_Sede & " as Id_Sede"
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql + vbCrLf + ", '" + Replace(C_Donor, "'", "''") + "' as Donor"
        End If

        If IsNt(C_Stato) = False Then
            Sql = Sql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If
        Sql = Sql + vbCrLf + ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        Sql = Sql + vbCrLf + " FROM "
        Sql = Sql + vbCrLf + "        conti INNER JOIN"
        Sql = Sql + vbCrLf + "        OrdineBilancio INNER JOIN"
        Sql = Sql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql + vbCrLf + "        INNER JOIN " + NomeContabilità + " AS P  ON  conti.IdConto =  P.IDConto "
        ' AreaBilOng is LEFT-joined to AreeBilanci first, and the ON that follows attaches that
        ' pair to the posting's account, so unmapped accounts still appear with a NULL area.
        Sql = Sql + vbCrLf + "        LEFT JOIN  AreaBilOng "
        Sql = Sql + vbCrLf + "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Sql = Sql + vbCrLf + "           ON  P.IDConto = AreaBilOng.IdConto"
        Sql = Sql + vbCrLf + "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql + vbCrLf + "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql + vbCrLf + " WHERE "
        ' A posting qualifies either by master 1 or 4 on project 10000001, or by its account being
        ' in area 4 or 5 whatever its master or project. The closing parenthesis makes the date
        ' range apply to both alternatives.
        Sql = Sql + vbCrLf + " ( "
        Sql = Sql + vbCrLf + " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        Sql = Sql + vbCrLf + " ( P.idprogettorendiconto = 10000001) ) "
        Sql = Sql + vbCrLf + " Or ( EXISTS"
        Sql = Sql + vbCrLf + " (    SELECT  idconto FROM  AreaBilOng ABO "
        Sql = Sql + vbCrLf + "      WHERE"
        Sql = Sql + vbCrLf + "      ABO.idconto =  P.IdConto"
        Sql = Sql + vbCrLf + "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Sql = Sql + vbCrLf + "  ))  "
        Sql = Sql + vbCrLf + " ) and  "
        Sql = Sql + vbCrLf + " P.DataTransazione Between "
        Sql = Sql + StringaData(DataIni)
        Sql = Sql + vbCrLf + " And "
        Sql = Sql + StringaData(DataFin)


        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql = Sql + vbCrLf + " and "
                    Sql = Sql + vbCrLf + StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql = Sql + vbCrLf + " and "
                    Sql = Sql + vbCrLf + StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql + vbCrLf + " and ("
                    Sql = Sql + vbCrLf + " P.idsedeamm= " & C_Sede
                    Sql = Sql + vbCrLf + "   )"
                Else
                    Sql = Sql + vbCrLf + " and ("
                    Sql = Sql + vbCrLf + " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql + vbCrLf + "  Or "
                        Sql = Sql + vbCrLf + " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql + vbCrLf + "   )"
                End If
            End If
        End If
        If Escluso = True Then
            Sql = Sql + ESoloLocoRifatta(C_Sede)
        End If


        If Check3 = 1 Then
            Sql = Sql + vbCrLf + " and ( EXISTS"
            Sql = Sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
            Sql = Sql + vbCrLf + "  WHERE"
            Sql = Sql + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql + vbCrLf + " and B.idsede =  P.idsede"
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoApertura()
            Sql = Sql + vbCrLf + " )))  "
        Else
            Sql = Sql + vbCrLf + " and (NOT EXISTS"
            Sql = Sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
            Sql = Sql + vbCrLf + "  WHERE"
            Sql = Sql + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql + vbCrLf + " and B.idsede =  P.idsede"
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql + vbCrLf + " or"
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql + vbCrLf + " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql + vbCrLf + "   )"
        End If
        'FINE -----------------------------

        If IsNt(Id_Area) = False Then
            ' Only the EXISTS test is applied here; the IdAreaBil column of this branch comes from
            ' AreaBilOng or from the literal.
            Sql = Sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql + vbCrLf + " where IdAreaBil =" & Id_Area
            Sql = Sql + vbCrLf + " and  "
            Sql = Sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql + vbCrLf + "  ) "
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql + vbCrLf + " and ( EXISTS"
            Sql = Sql + vbCrLf + "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql + vbCrLf + "    WHERE"
            Sql = Sql + vbCrLf + "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql + vbCrLf + "       and ("
            Sql = Sql + vbCrLf + "        FN.finanziatore like '" + Replace(C_Donor, "'", "''") + "'"
            Sql = Sql + vbCrLf + "   )))  "
        End If

        Sql = Sql + vbCrLf + " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            ' Groups by the account-mapping area, matching the column chosen for this branch.
            Sql = Sql + vbCrLf + " AreaBilOng.IdAreaBil, "


        End If
        Sql = Sql + vbCrLf + " OrdineBilancio.Ordine, "
        Sql = Sql + vbCrLf + " OrdineBilancio.IDMacro, "
        Sql = Sql + vbCrLf + " gruppicoge.IdGruppi, gruppicogericlcee.idmacroconticoge,"
        Sql = Sql + vbCrLf + " OrdineBilancio.Natura, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idcodice "

        ' The project is grouped only when it is a real column; with the literal 10000001 there is
        ' nothing to group.
        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + ", P.idprogettorendiconto"
        End If

        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", P.idsedecompetenza"
        End If
        Sql = Sql + vbCrLf + ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        Sql = Sql + vbCrLf + " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' Third branch: balance accounts of masters 2 or 3, restricted by INNER JOINs to accounts
        ' that have an AreaBilOng mapping with an existing AreeBilanci row.
        Sql = Sql + vbCrLf + "  UNION ALL SELECT  TOP (100) PERCENT "
        Sql = Sql + vbCrLf + "'" + Replace(IsoValuta, "'", "''") + "' as IsoValuta , "
        Sql = Sql + vbCrLf + "'" & DataIni & "' as Inizio , "
        Sql = Sql + vbCrLf + "'" & DataFin & "' as Fine , "

        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            ' The area comes from AreeBilanci, which is non-null here because of the inner joins.
            Sql = Sql + vbCrLf + " AreeBilanci.IdAreaBil, "
        End If

        Sql = Sql + vbCrLf + " OrdineBilancio.Ordine, "
        Sql = Sql + vbCrLf + " OrdineBilancio.IDMacro, "
        Sql = Sql + vbCrLf + " gruppicoge.IdGruppi, gruppicogericlcee.idmacroconticoge  as IdMacroCee,"

        Sql = Sql + vbCrLf + " OrdineBilancio.Natura, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Gruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Sottogruppi, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idcodice  as  Contoreport, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto as Dettagli, "
        Sql = Sql + vbCrLf + " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + ", P.idprogettorendiconto"
        Else
            Sql = Sql + vbCrLf + ", 10000001 as idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", P.idsedecompetenza"
        End If


        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", " & C_Sede & " as Id_Sede"
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql + vbCrLf + ", '" + Replace(C_Donor, "'", "''") + "' as Donor"
        End If

        If IsNt(C_Stato) = False Then
            Sql = Sql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If
        Sql = Sql + vbCrLf + ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        Sql = Sql + vbCrLf + " FROM "
        Sql = Sql + vbCrLf + "        conti INNER JOIN"
        Sql = Sql + vbCrLf + "        OrdineBilancio INNER JOIN"
        Sql = Sql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql + vbCrLf + "        INNER JOIN " + NomeContabilità + " AS P  ON  conti.IdConto =  P.IDConto "
        Sql = Sql + vbCrLf + "        INNER JOIN  AreaBilOng "
        Sql = Sql + vbCrLf + "        INNER JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Sql = Sql + vbCrLf + "           ON  P.IDConto = AreaBilOng.IdConto"
        Sql = Sql + vbCrLf + "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql + vbCrLf + "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql + vbCrLf + " WHERE "
        Sql = Sql + vbCrLf + " (conti.idmastro = 2 or conti.idmastro = 3 ) and  "
        Sql = Sql + vbCrLf + " ( P.DataTransazione BETWEEN "

        ' The start of the range moves to F_DataEsercizio() unless DataIni falls in an earlier
        ' year. With DataIni in year Y-1 and F_DataEsercizio() in year Y, DataIni is used. With
        ' both in year Y, F_DataEsercizio() is used even if DataIni is later.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Sql = Sql + StringaData(DataIni)
        Else
            Sql = Sql + StringaData(F_DataEsercizio())
        End If


        Sql = Sql + vbCrLf + " AND "
        Sql = Sql + StringaData(DataFin)

        ' Closes the parenthesis opened around the BETWEEN, so the filters below attach with AND
        ' outside it.
        Sql = Sql + vbCrLf + " )"

        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql = Sql + vbCrLf + " and "
                    Sql = Sql + vbCrLf + StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql = Sql + vbCrLf + " and "
                    Sql = Sql + vbCrLf + StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql + vbCrLf + " and ("
                    Sql = Sql + vbCrLf + " P.idsedeamm= " & C_Sede
                    Sql = Sql + vbCrLf + "   )"
                Else
                    Sql = Sql + vbCrLf + " and ("
                    Sql = Sql + vbCrLf + " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql + vbCrLf + "  Or "
                        Sql = Sql + vbCrLf + " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql + vbCrLf + "   )"
                End If
            End If
        End If

        If Escluso = True Then
            Sql = Sql + ESoloLocoRifatta(C_Sede)
        End If

        If Check3 = 1 Then
            Sql = Sql + vbCrLf + " and ( EXISTS"
            Sql = Sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
            Sql = Sql + vbCrLf + "  WHERE"
            Sql = Sql + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql + vbCrLf + " and B.idsede =  P.idsede"
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoApertura()
            Sql = Sql + vbCrLf + " )))  "
        Else
            Sql = Sql + vbCrLf + " and (NOT EXISTS"
            Sql = Sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
            Sql = Sql + vbCrLf + "  WHERE"
            Sql = Sql + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql + vbCrLf + " and B.idsede =  P.idsede"
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql + vbCrLf + " or"
            Sql = Sql + vbCrLf + " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql + vbCrLf + " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + " and ("
            Sql = Sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            Sql = Sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql + vbCrLf + " where IdAreaBil =" & Id_Area
            Sql = Sql + vbCrLf + " and  "
            Sql = Sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql + vbCrLf + "  ) "
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql + vbCrLf + " and ( EXISTS"
            Sql = Sql + vbCrLf + "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql + vbCrLf + "    WHERE"
            Sql = Sql + vbCrLf + "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql + vbCrLf + "       and ("
            Sql = Sql + vbCrLf + "        FN.finanziatore like '" + Replace(C_Donor, "'", "''") + "'"
            Sql = Sql + vbCrLf + "   )))  "

        End If

        Sql = Sql + vbCrLf + " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            ' Groups by the AreeBilanci area, matching the column chosen in this branch's SELECT.
            Sql = Sql + vbCrLf + " AreeBilanci.IdAreaBil, "
        End If
        Sql = Sql + vbCrLf + " OrdineBilancio.Ordine, "
        Sql = Sql + vbCrLf + " OrdineBilancio.IDMacro, "
        Sql = Sql + vbCrLf + " gruppicoge.IdGruppi, gruppicogericlcee.idmacroconticoge,"
        Sql = Sql + vbCrLf + " OrdineBilancio.Natura, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.conto, "
        Sql = Sql + vbCrLf + " gruppicogericlcee.idcodice "

        If IsNt(C_Progetto) = False Then
            Sql = Sql + vbCrLf + ", P.idprogettorendiconto"
        End If

        If IsNt(C_Sede) = False Then
            Sql = Sql + vbCrLf + ", P.idsedecompetenza"
        End If
        Sql = Sql + vbCrLf + ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"
        Sql = Sql + vbCrLf + " having Sum(eurodepositi-EuroPrelievi) <> 0 "
        ' Closes the parenthesis opened right after "Create view EstrazioneBilancioRpt as".
        Sql = Sql + vbCrLf + " ) "

        ' Repeats the reset so no handler is active when cn runs the full CREATE VIEW text as a
        ' single statement.
        On Error GoTo 0
        ' If creation fails, the error is raised to the caller. If the drop above succeeded, no
        ' view is left behind.
        cn.Execute(Sql)
        ' Prevents falling through into the label. Resume Next reached without an active error
        ' would itself raise an error.
        Exit Sub
errore:
        ' Continues with the statement after the one that failed, which in practice skips a failed
        ' drop.
        Resume Next
    End Sub
End Module
