' Recreates the SQL view EstrazioneBilancioRpt, which holds account balances for a date range, by
' dropping it and executing one long CREATE VIEW statement built by string concatenation. The view
' body is four SELECTs joined by UNION. Two cover idmastro 1 or 4 and two cover the other idmastro
' values, and each pair is split into idValuta above 1001 and equal to 1001. Every branch carries
' the same optional filters (state or site, opening/closing transactions, project, area, donor).
' These are driven by the parameters and by the module-level values Id_Area, NomeContabilità and
' Escluso. The view is database state shared across calls: any call that passes the early checks
' replaces whatever the previous call created.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Its only effect is the view left in the database. DataIni and DataFin bound the period, and
    ''' IsoValuta is copied into every row. C_Progetto, C_Sede, C_Stato and C_Donor each add a
    ''' filter when IsNothing.IsNt does not report them as empty. Check1 = 1 sets Escluso. Check3 =
    ''' 1 switches from excluding closing-account transactions to keeping only opening-account ones.
    ''' Check7 = 1 or Escluso selects SediBilSoloAmm or the idsedeamm-only site filter. Check2 = 1
    ''' drops the idsedeamm alternative from the other site filter.
    ''' </summary>
    Public Sub StampaBilancioPdCProValDet(ByRef DataIni As Date, ByRef DataFin As Date,
                                               ByRef C_Progetto As Double, ByRef IsoValuta As String,
                                               ByRef C_Sede As Double, ByRef Check3 As Integer,
                                               ByRef C_Stato As Double,
                                               ByRef C_Donor As String, ByRef Check1 As Integer,
                                       ByRef Check2 As Integer, ByRef Check7 As Integer)


        ' Grows one fragment at a time, each usually prefixed by vbCrLf, until it holds the full
        ' CREATE VIEW statement; nothing is executed from it until the very end.
        Dim Condizione As String


        ' These checks run before the drop, so an early exit leaves any previously created
        ' EstrazioneBilancioRpt in place and untouched.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub


        ' IsoValuta is needed only as a literal column, yet without it the procedure stops before
        ' touching the database at all.
        If IsNothing.IsNt(IsoValuta) Then Exit Sub

        ' Doubling single quotes keeps the value inside its SQL string literal: a value A'B
        ' becomes A''B, which SQL Server reads back as A'B.
        Dim ValutaSql As String = Replace(IsoValuta, "'", "''")
        ' DonorSql serves both as the Donor column literal and as the LIKE pattern, so the same
        ' doubling applies to both; % and _ in the donor text still act as LIKE wildcards.
        Dim DonorSql As String = Replace(C_Donor, "'", "''")

        ' Until the drop below has run, any runtime error resumes at the statement after the one
        ' that failed.
        On Error GoTo errore


        ' SQL Server refuses CREATE VIEW when the view already exists, so the old definition is
        ' removed first. On the first run, or after an earlier CREATE failed, the view is absent,
        ' the drop raises an error and the handler skips past it.
        Condizione = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(Condizione)
        ' From here on errors are no longer skipped: a failure in StringaData, F_DataEsercizio or
        ' the account-id lookups stops the procedure after the old view is already gone.
        On Error GoTo 0

        ' Escluso is a module-level flag, not a local. It is reset on every call and then read by
        ' all four branches, both to choose the site filter and to decide whether
        ' StampaRicevuta.ESoloLocoRifatta is appended.
        Escluso = False
        If Check1 = 1 Then
            Escluso = True
        End If

        ' This opening parenthesis is closed only after the fourth branch's HAVING clause, so the
        ' whole UNION forms the view body.
        Condizione = "Create view EstrazioneBilancioRpt as ("

        ' First branch: accounts with idmastro 1 or 4, postings with idValuta above 1001, and a
        ' period of exactly DataIni to DataFin. TOP (100) PERCENT keeps every row.
        Condizione = Condizione & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' IsoValuta, Inizio and Fine are the same constants on every row; being literals, they
        ' need no place in GROUP BY.
        Condizione = Condizione & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        ' Here DataIni and DataFin become text through Visual Basic's default Date conversion,
        ' while the WHERE clause formats them through StringaData, so the two renderings need not
        ' match.
        Condizione = Condizione & vbCrLf & "'" & DataIni & "' as Inizio , "
        Condizione = Condizione & vbCrLf & "'" & DataFin & "' as Fine , "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "

        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        ' BudgetItem and Dettagli are exposed as Contoreport and NomeConto. GROUP BY below lists
        ' the base column names because SQL Server does not accept select-list aliases there.
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        Condizione = Condizione & vbCrLf & " P.idValuta,"


        ' Valuta sums deposits minus withdrawals and Saldo sums DareBLoco minus AvereBLoco, both
        ' cast to two decimals. Example: a group with DareBLoco 300 and AvereBLoco 120 gives Saldo
        ' 180.00.
        Condizione = Condizione & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        Condizione = Condizione & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        ' Every branch selects and groups by idprogettorendiconto, so each account line is split
        ' per reporting project even when no project filter is set.
        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"

        ' idsedecompetenza is added to the SELECT under the same condition that adds it to GROUP
        ' BY below. The two must stay paired, or SQL Server rejects the non-aggregated column.
        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If

        ' Id_Sede, Donor, IdStato and idAreaBil appear as constant columns only when their source
        ' is set. Each branch adds them under identical conditions, which keeps the column count
        ' and order equal across the UNION.
        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & ", '" & DonorSql & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Condizione = Condizione & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        ' conti joins gruppicoge via IdGruppoCoge, and gruppicoge joins OrdineBilancio via the
        ' macro id. The posting source P joins by account. Only accounts found in all three inner
        ' joins contribute.
        Condizione = Condizione & vbCrLf & " FROM "
        Condizione = Condizione & vbCrLf & "        conti INNER JOIN"
        Condizione = Condizione & vbCrLf & "        OrdineBilancio INNER JOIN"
        Condizione = Condizione & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Condizione = Condizione & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità is spliced in as a table or view name, not as a literal. The same source
        ' is reused as B in the transaction subqueries further down.
        Condizione = Condizione & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' LEFT JOIN keeps groups that have no matching GruppiCogeRiclCee row; their Conto is NULL.
        Condizione = Condizione & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Condizione = Condizione & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Condizione = Condizione & vbCrLf & " WHERE "
        ' This idmastro test separates the first and third branches (1 or 4) from the second and
        ' fourth (2, 3 or above 4). An idmastro of 0, a negative value or NULL falls into no
        ' branch.
        Condizione = Condizione & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Condizione = Condizione & vbCrLf & " ( P.idValuta> 1001) AND "
        ' BETWEEN includes both ends, so postings dated exactly on DataIni or DataFin are counted,
        ' as far as StringaData's rendering matches the stored dates.
        Condizione = Condizione & vbCrLf & " P.DataTransazione Between "
        Condizione = Condizione & StringaData(DataIni)
        Condizione = Condizione & vbCrLf & " And "
        Condizione = Condizione & StringaData(DataFin)

        ' When C_Stato is set, the site condition comes from SediBilAmm or SediBilSoloAmm, and
        ' C_Sede is not used for filtering, although it still produces the Id_Sede column.
        ' SediBilSoloAmm is chosen as soon as Check7 = 1 or Escluso is True.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    ' StringaUtile is a module-level buffer overwritten here. Its text follows a
                    ' bare and, so it has to be a complete boolean condition written against alias
                    ' P.
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If

            End If
        Else
            ' Without C_Stato, a set C_Sede filters by site. Example with C_Sede 5: Check7 = 1 or
            ' Escluso gives and ( P.idsedeamm= 5 ). Otherwise, Check2 = 0 gives (
            ' P.idsedecompetenza= 5 Or P.idsedeamm= 5 ), and Check2 = 1 gives only
            ' P.idsedecompetenza= 5.
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    Condizione = Condizione & vbCrLf & "   )"
                Else
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Condizione = Condizione & vbCrLf & "  Or "
                        Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Condizione = Condizione & vbCrLf & "   )"
                End If
            End If
        End If

        ' The returned text is appended with no vbCrLf or and in front, so it has to carry its own
        ' leading connector. It receives C_Sede whether or not C_Sede is set.
        If Escluso = True Then Condizione = Condizione & StampaRicevuta.ESoloLocoRifatta(C_Sede)


        ' Check3 = 1 keeps only postings whose transaction, matched on NumeroTransazione and
        ' idsede, has some line on the account returned by Id_contoApertura; the posting's own
        ' line can be that line.
        If Check3 = 1 Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoApertura()
            Condizione = Condizione & vbCrLf & ")))  "
        Else
            ' Otherwise any posting whose transaction has a line on either closing account is left
            ' out, together with every other line of that same transaction.
            Condizione = Condizione & vbCrLf & "and (NOT EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
            Condizione = Condizione & vbCrLf & "or"
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
            Condizione = Condizione & vbCrLf & ")))  "
        End If

        ' C_Progetto is compared numerically with idprogettorendiconto, narrowing the per-project
        ' rows to a single project.
        If Not IsNothing.IsNt(C_Progetto) Then
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Condizione = Condizione & vbCrLf & "   )"
        End If
        ' Id_Area keeps only projects listed for that area in AreaBilProgetti; postings of a
        ' project with no such row are dropped.
        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & "and exists ( Select idprogetto from AreaBilProgetti "
            Condizione = Condizione & vbCrLf & "where IdAreaBil =" & Id_Area
            Condizione = Condizione & vbCrLf & "and  "
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Condizione = Condizione & vbCrLf & "  ) "
        End If

        ' The financier of the posting's project must match DonorSql with LIKE. Without wildcards
        ' this acts as an equality test under the column's collation.
        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Condizione = Condizione & vbCrLf & "    WHERE"
            Condizione = Condizione & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Condizione = Condizione & vbCrLf & "       and ("
            Condizione = Condizione & vbCrLf & "        FN.finanziatore like '" & DonorSql & "'"
            Condizione = Condizione & vbCrLf & "   )))  "
        End If

        ' Every non-literal, non-aggregated SELECT column must be listed here. The order does not
        ' affect the result, which is why later branches place P.idValuta elsewhere.
        Condizione = Condizione & vbCrLf & " GROUP BY "
        ' P.idValuta is part of the key, so one account posted in two currencies yields two rows,
        ' each with its own Valuta and Saldo.
        Condizione = Condizione & vbCrLf & " P.idValuta,"
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli "
        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If
        ' Groups whose local balance nets to zero are dropped even if their currency sum is not
        ' zero. Example: DareBLoco 150 against AvereBLoco 150 with Valuta 20.00 leaves no row.
        Condizione = Condizione & vbCrLf & " HAVING not Sum(DareBLoco-AvereBLoco) =0 "

        ' Second branch: idmastro 2, 3 or above 4, still with idValuta above 1001, but with a
        ' start date chosen below from the exercise year rather than always DataIni.
        Condizione = Condizione & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        Condizione = Condizione & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        Condizione = Condizione & vbCrLf & "'" & DataIni & "' as Inizio , "
        Condizione = Condizione & vbCrLf & "'" & DataFin & "' as Fine , "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "


        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli as NomeConto, "


        Condizione = Condizione & vbCrLf & " P.idValuta,"


        Condizione = Condizione & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        Condizione = Condizione & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"

        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & ", '" & DonorSql & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Condizione = Condizione & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        Condizione = Condizione & vbCrLf & " FROM "
        Condizione = Condizione & vbCrLf & "        conti INNER JOIN"
        Condizione = Condizione & vbCrLf & "        OrdineBilancio INNER JOIN"
        Condizione = Condizione & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Condizione = Condizione & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Condizione = Condizione & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Condizione = Condizione & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Condizione = Condizione & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Condizione = Condizione & vbCrLf & " WHERE "
        Condizione = Condizione & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Condizione = Condizione & vbCrLf & " ( P.idValuta> 1001) AND "

        ' The parenthesis opened here closes right after DataFin, keeping the BETWEEN a single
        ' grouped term ahead of the optional and-filters.
        Condizione = Condizione & vbCrLf & " ( P.DataTransazione BETWEEN "


        ' Only years are compared. If DataIni is in year N-1 and F_DataEsercizio in year N, the
        ' range starts at DataIni. If DataIni is in year N, even months after F_DataEsercizio, the
        ' range starts at F_DataEsercizio, so this branch can include postings dated before
        ' DataIni.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Condizione = Condizione & StringaData(DataIni)
        Else
            Condizione = Condizione & StringaData(F_DataEsercizio)
        End If

        ' DataFin is the upper bound in all four branches; only the lower bound differs between
        ' the pairs.
        Condizione = Condizione & vbCrLf & " AND " & StringaData(DataFin)
        Condizione = Condizione & vbCrLf & " )"


        ' The filters from here to GROUP BY repeat those of the first branch. A change made to one
        ' branch has to be made in all four, or the branches will select under different rules.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If

            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    Condizione = Condizione & vbCrLf & "   )"
                Else
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Condizione = Condizione & vbCrLf & "  Or "
                        Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Condizione = Condizione & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then Condizione = Condizione & StampaRicevuta.ESoloLocoRifatta(C_Sede)


        If Check3 = 1 Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoApertura()
            Condizione = Condizione & vbCrLf & ")))  "
        Else
            Condizione = Condizione & vbCrLf & "and (NOT EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
            Condizione = Condizione & vbCrLf & "or"
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
            Condizione = Condizione & vbCrLf & ")))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Condizione = Condizione & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & "and exists ( Select idprogetto from AreaBilProgetti "
            Condizione = Condizione & vbCrLf & "where IdAreaBil =" & Id_Area
            Condizione = Condizione & vbCrLf & "and  "
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Condizione = Condizione & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Condizione = Condizione & vbCrLf & "    WHERE"
            Condizione = Condizione & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Condizione = Condizione & vbCrLf & "       and ("
            Condizione = Condizione & vbCrLf & "        FN.finanziatore like '" & DonorSql & "'"
            Condizione = Condizione & vbCrLf & "   )))  "
        End If



        ' These are the same key columns as the first branch in a different order. P.idValuta
        ' stays in the key, so each currency still gets its own row.
        Condizione = Condizione & vbCrLf & " GROUP BY "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem, "
        Condizione = Condizione & vbCrLf & " P.idValuta,"
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli"
        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If
        ' The zero-balance HAVING applies within each branch, before UNION combines the branch
        ' results.
        Condizione = Condizione & vbCrLf & " HAVING not Sum(DareBLoco-AvereBLoco) =0 "


        ' Third branch, mirroring the first: idmastro 1 or 4 over DataIni to DataFin, but only for
        ' idValuta equal to 1001, with Valuta taken from other columns.
        Condizione = Condizione & vbCrLf & " UNION SELECT  TOP (100) PERCENT "
        Condizione = Condizione & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        Condizione = Condizione & vbCrLf & "'" & DataIni & "' as Inizio , "
        Condizione = Condizione & vbCrLf & "'" & DataFin & "' as Fine , "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "


        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli as NomeConto, "


        Condizione = Condizione & vbCrLf & " P.idValuta,"


        ' Only the source of Valuta differs from the first branch: eurodepositi minus
        ' EuroPrelievi. Saldo is computed exactly as before.
        Condizione = Condizione & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Valuta, "
        Condizione = Condizione & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"


        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & ", '" & DonorSql & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Condizione = Condizione & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        Condizione = Condizione & vbCrLf & " FROM "
        Condizione = Condizione & vbCrLf & "        conti INNER JOIN"
        Condizione = Condizione & vbCrLf & "        OrdineBilancio INNER JOIN"
        Condizione = Condizione & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Condizione = Condizione & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Condizione = Condizione & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Condizione = Condizione & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Condizione = Condizione & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"


        Condizione = Condizione & vbCrLf & " WHERE "
        Condizione = Condizione & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' Equality here, against greater-than in the first two branches, splits postings into
        ' non-overlapping sets by idValuta; a posting with idValuta below 1001 appears in no
        ' branch.
        Condizione = Condizione & vbCrLf & "  ( P.idValuta= 1001) and "
        Condizione = Condizione & vbCrLf & " P.DataTransazione Between "
        Condizione = Condizione & StringaData(DataIni)
        Condizione = Condizione & vbCrLf & " And "
        Condizione = Condizione & StringaData(DataFin)


        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If

            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    Condizione = Condizione & vbCrLf & "   )"
                Else
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Condizione = Condizione & vbCrLf & "  Or "
                        Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Condizione = Condizione & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then Condizione = Condizione & StampaRicevuta.ESoloLocoRifatta(C_Sede)


        If Check3 = 1 Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoApertura()
            Condizione = Condizione & vbCrLf & ")))  "
        Else
            Condizione = Condizione & vbCrLf & "and (NOT EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
            Condizione = Condizione & vbCrLf & "or"
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
            Condizione = Condizione & vbCrLf & ")))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Condizione = Condizione & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & "and exists ( Select idprogetto from AreaBilProgetti "
            Condizione = Condizione & vbCrLf & "where IdAreaBil =" & Id_Area
            Condizione = Condizione & vbCrLf & "and  "
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Condizione = Condizione & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Condizione = Condizione & vbCrLf & "    WHERE"
            Condizione = Condizione & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Condizione = Condizione & vbCrLf & "       and ("
            Condizione = Condizione & vbCrLf & "        FN.finanziatore like '" & DonorSql & "'"
            Condizione = Condizione & vbCrLf & "   )))  "
        End If


        Condizione = Condizione & vbCrLf & " GROUP BY "
        Condizione = Condizione & vbCrLf & " P.idValuta,"
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli "
        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If
        Condizione = Condizione & vbCrLf & " HAVING not Sum(DareBLoco-AvereBLoco) =0 "

        ' Fourth branch: the idValuta = 1001 counterpart of the second, with the same year-based
        ' start date and the eurodepositi/EuroPrelievi columns for Valuta.
        Condizione = Condizione & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        Condizione = Condizione & vbCrLf & "'" & ValutaSql & "' as IsoValuta , "
        Condizione = Condizione & vbCrLf & "'" & DataIni & "' as Inizio , "
        Condizione = Condizione & vbCrLf & "'" & DataFin & "' as Fine , "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "

        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        Condizione = Condizione & vbCrLf & " P.idValuta,"

        Condizione = Condizione & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Valuta, "
        Condizione = Condizione & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"

        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & ", '" & DonorSql & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Condizione = Condizione & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        Condizione = Condizione & vbCrLf & " FROM "
        Condizione = Condizione & vbCrLf & "        conti INNER JOIN"
        Condizione = Condizione & vbCrLf & "        OrdineBilancio INNER JOIN"
        Condizione = Condizione & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Condizione = Condizione & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Condizione = Condizione & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Condizione = Condizione & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Condizione = Condizione & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Condizione = Condizione & vbCrLf & " WHERE "
        Condizione = Condizione & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Condizione = Condizione & vbCrLf & "  ( P.idValuta= 1001) and "
        Condizione = Condizione & vbCrLf & " ( P.DataTransazione BETWEEN "


        ' This repeats the year comparison of the second branch. Both must stay identical, or the
        ' two currency groups of these accounts would cover different periods.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Condizione = Condizione & StringaData(DataIni)
        Else
            Condizione = Condizione & StringaData(F_DataEsercizio)
        End If

        Condizione = Condizione & vbCrLf & " AND " & StringaData(DataFin)
        Condizione = Condizione & vbCrLf & " )"


        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Condizione = Condizione & vbCrLf & "and "
                    Condizione = Condizione & vbCrLf & StringaUtile
                End If

            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    Condizione = Condizione & vbCrLf & "   )"
                Else
                    Condizione = Condizione & vbCrLf & "and ("
                    Condizione = Condizione & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Condizione = Condizione & vbCrLf & "  Or "
                        Condizione = Condizione & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Condizione = Condizione & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then Condizione = Condizione & StampaRicevuta.ESoloLocoRifatta(C_Sede)


        If Check3 = 1 Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoApertura()
            Condizione = Condizione & vbCrLf & ")))  "
        Else
            Condizione = Condizione & vbCrLf & "and (NOT EXISTS"
            Condizione = Condizione & vbCrLf & "(SELECT  numerotransazione FROM " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & " WHERE"
            Condizione = Condizione & vbCrLf & "B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & "and B.idsede =  P.idsede"
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
            Condizione = Condizione & vbCrLf & "or"
            Condizione = Condizione & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
            Condizione = Condizione & vbCrLf & ")))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            Condizione = Condizione & vbCrLf & "and ("
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Condizione = Condizione & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            Condizione = Condizione & vbCrLf & "and exists ( Select idprogetto from AreaBilProgetti "
            Condizione = Condizione & vbCrLf & "where IdAreaBil =" & Id_Area
            Condizione = Condizione & vbCrLf & "and  "
            Condizione = Condizione & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Condizione = Condizione & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Condizione = Condizione & vbCrLf & "and ( EXISTS"
            Condizione = Condizione & vbCrLf & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Condizione = Condizione & vbCrLf & "    WHERE"
            Condizione = Condizione & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Condizione = Condizione & vbCrLf & "       and ("
            Condizione = Condizione & vbCrLf & "        FN.finanziatore like '" & DonorSql & "'"
            Condizione = Condizione & vbCrLf & "   )))  "
        End If


        Condizione = Condizione & vbCrLf & " GROUP BY "


        Condizione = Condizione & vbCrLf & " OrdineBilancio.Ordine, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.IDMacro, "
        Condizione = Condizione & vbCrLf & " gruppicoge.IdGruppi, "
        Condizione = Condizione & vbCrLf & " OrdineBilancio.Natura, "
        Condizione = Condizione & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Gruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.Sottogruppi, "
        Condizione = Condizione & vbCrLf & " gruppicoge.BudgetItem, "
        Condizione = Condizione & vbCrLf & " P.idValuta,"
        Condizione = Condizione & vbCrLf & " gruppicoge.Dettagli"
        Condizione = Condizione & vbCrLf & ", P.idprogettorendiconto"

        If Not IsNothing.IsNt(C_Sede) Then
            Condizione = Condizione & vbCrLf & ", P.idsedecompetenza"
        End If
        ' This is the last branch's HAVING; the next line closes the parenthesis opened right
        ' after Create view.
        Condizione = Condizione & vbCrLf & " HAVING not Sum(DareBLoco-AvereBLoco) =0 "
        Condizione = Condizione & vbCrLf & " ) "

        On Error GoTo 0

        ' If this CREATE fails, the view dropped above stays absent and the error reaches the
        ' caller.
        cn.Execute(Condizione)

        ' Exit Sub keeps normal flow from falling into the errore label, where Resume Next without
        ' an active error would itself raise a runtime error.
        Exit Sub

errore:
        ' Resume Next continues with the statement after the one that failed. The handler is
        ' active only around the drop, so it only ever absorbs a failure of that step.
        Resume Next

    End Sub


End Module
