' Recreates the database view EstrazioneBilancioProgetto, which totals transaction amounts per
' account group for a date range, and then refreshes linked tables. The method first drops the old
' view and ignores any error from that, then assembles one CREATE VIEW statement as a UNION ALL of
' three grouped SELECTs that share the same column list. The first branch takes mastro 1 and 4
' rows of projects above 10000001, the second takes project 10000001 plus accounts listed in
' AreaBilOng areas 4 or 5, and the third takes the other mastri from the fiscal-year start. Every
' branch applies the same Check3 opening/closing filter and the optional project and site filters
' held in form state (Id_Area, C_Progetto, C_Sede).
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Public Sub StampaBilancioBisValuta(ByVal DataIni As Date,
                                   ByVal DataFin As Date,
                                   ByVal C_Sede As Double,
                                   ByVal IsoValuta As String,
                                   ByVal Vero As Boolean)
        ' Each missing-argument check returns before anything is touched, so the existing view
        ' stays as it was.
        If IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNt(DataFin) Then
            Exit Sub
        End If
        If IsNt(IsoValuta) Then
            Exit Sub
        End If

        ' Dropping fails when the view does not exist yet, and Resume Next skips that error so the
        ' create below still runs.
        On Error Resume Next
        Dim Sr0 As String
        Sr0 = "drop view EstrazioneBilancioProgetto "
        cn.Execute(Sr0)


        ' From here every error jumps to Detect_Err, which shows the message and resumes at the
        ' next statement.
        On Error GoTo Detect_Err
        Dim SR As String
        SR = "Create view EstrazioneBilancioProgetto as ("
        SR = SR & vbCrLf & " SELECT "
        ' Single quotes in the ISO code are doubled so the text literal stays well formed inside
        ' the view definition.
        SR = SR & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are stored as text literals built from the default Date-to-string
        ' conversion, while the WHERE clauses below use StringaData for the actual range.
        SR = SR & vbCrLf & "'" & DataIni & "' as Inizio , "
        SR = SR & vbCrLf & "'" & DataFin & "' as Fine , "
        ' When Id_Area is set, every row gets that constant as its area. The GROUP BY then leaves
        ' the area out because a literal needs no grouping.
        If Not IsNt(Id_Area) Then

            SR = SR & vbCrLf & Id_Area & " as IdAreaBil, "
        Else

            SR = SR & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        SR = SR & vbCrLf & " OrdineBilancio.Ordine, "
        SR = SR & vbCrLf & " OrdineBilancio.IDMacro, "
        SR = SR & vbCrLf & " gruppicoge.IdGruppi, "
        SR = SR & vbCrLf & " OrdineBilancio.Natura, "
        SR = SR & vbCrLf & " gruppicoge.Gruppi, "
        SR = SR & vbCrLf & " gruppicoge.Sottogruppi, "
        SR = SR & vbCrLf & " gruppicoge.category,  "
        SR = SR & vbCrLf & " gruppicoge.Number, "
        SR = SR & vbCrLf & "  gruppicoge.BudgetItem as ContoReport, "
        SR = SR & vbCrLf & "  gruppicoge.Dettagli AS Dettagli, "

        ' Vero adds the currency total here and P.idValuta to both the select list and GROUP BY of
        ' every branch. Totals are then split per currency and each branch keeps the same column
        ' count, which UNION ALL requires.
        If Vero Then

            SR = SR & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If

        ' Net amount is deposits minus withdrawals from the Euro* columns, cast to decimal(18,2).
        ' Sum ignores NULL rows and yields NULL if every row is NULL.
        SR = SR & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        SR = SR & vbCrLf & ", GruppiCogeRiclCee.conto"

        If Vero Then

            SR = SR & vbCrLf & ", P.idValuta "
        End If
        ' The site is emitted as a constant column in all three branches, so the branches stay
        ' aligned whether or not a site is given.
        If Not IsNt(C_Sede) Then
            SR = SR & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        End If

        ' F_AreaBilProg must supply the FROM and joins that define the names used below: P, conti,
        ' gruppicoge, OrdineBilancio and AreaBilProgetti.
        SR = SR & vbCrLf & F_AreaBilProg()
        ' A LEFT join keeps groups that have no reclassification row. Their conto is then NULL.
        SR = SR & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        SR = SR & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        SR = SR & vbCrLf & " WHERE "
        SR = SR & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' Only projects strictly above 10000001 land here. Project 10000001 itself is picked up by
        ' the second branch.
        SR = SR & vbCrLf & "(P.idprogettorendiconto > 10000001) and "
        SR = SR & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        SR = SR & vbCrLf & "And " & StringaData(DataFin)

        'ESCLUDO  I PROGETTI ONG che sono esenti Iva
        SR = SR & vbCrLf & " and not ( EXISTS"
        SR = SR & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        SR = SR & vbCrLf & "  WHERE"
        SR = SR & vbCrLf & " ABO.idconto = P.IdConto"
        SR = SR & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        SR = SR & vbCrLf & " ))  "

        On Error GoTo Detect_Err

        ' Checked: keep only transactions that have, under the same number and site in
        ' NomeContabilità, a line on the opening account. Unchecked: drop transactions that have a
        ' line on either closing account. The same test is repeated in each branch.
        If Check3.CheckState = CheckState.Checked Then
            SR = SR & vbCrLf & " and ( EXISTS"
            SR = SR & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SR = SR & vbCrLf & "  WHERE"
            SR = SR & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SR = SR & vbCrLf & " and B.idsede = P.idsede"
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " b.idconto = " & Id_contoApertura()
            SR = SR & vbCrLf & " )))  "
        Else

            SR = SR & vbCrLf & " and (NOT EXISTS"
            SR = SR & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SR = SR & vbCrLf & "  WHERE"
            SR = SR & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SR = SR & vbCrLf & " and B.idsede = P.idsede"
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SR = SR & vbCrLf & " or"
            SR = SR & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SR = SR & vbCrLf & " )))  "

        End If

        ' An optional single-project filter, appended to each branch's WHERE.
        If Not IsNt(C_Progetto) Then
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            SR = SR & vbCrLf & "   )"
        End If

        If Not IsNt(C_Sede) Then
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " P.idsedecompetenza= " & C_Sede
            SR = SR & vbCrLf & "   )"
        End If

        ' GROUP BY must list every non-aggregated, non-constant column of the select list above.
        ' Adding a column there without adding it here makes the CREATE fail.
        SR = SR & vbCrLf & " GROUP BY "
        If Not IsNt(Id_Area) Then

        Else
            SR = SR & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If

        SR = SR & vbCrLf & " OrdineBilancio.Ordine, "
        SR = SR & vbCrLf & " OrdineBilancio.IDMacro, "
        SR = SR & vbCrLf & " gruppicoge.IdGruppi, "
        SR = SR & vbCrLf & " OrdineBilancio.Natura, "
        SR = SR & vbCrLf & " gruppicoge.Gruppi, "
        SR = SR & vbCrLf & " gruppicoge.Sottogruppi, "
        SR = SR & vbCrLf & " gruppicoge.category,  "
        SR = SR & vbCrLf & " gruppicoge.Number, "
        SR = SR & vbCrLf & "  gruppicoge.BudgetItem, "
        SR = SR & vbCrLf & "  gruppicoge.Dettagli "
        SR = SR & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero Then

            SR = SR & vbCrLf & ",P.idValuta "
        End If

        ' UNION ALL keeps rows that are equal in every column across branches apart.
        SR = SR & vbCrLf & " UNION ALL SELECT "
        SR = SR & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        SR = SR & vbCrLf & "'" & DataIni & "' as Inizio , "
        SR = SR & vbCrLf & "'" & DataFin & "' as Fine , "
        ' Here the constant area is appended without a line break. The previous fragment already
        ' ends with a comma and space, so the SQL stays valid.
        If Not IsNt(Id_Area) Then

            SR = SR & Id_Area & " as IdAreaBil, "
        Else

            SR = SR & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        SR = SR & vbCrLf & " OrdineBilancio.Ordine, "
        SR = SR & vbCrLf & " OrdineBilancio.IDMacro, "
        SR = SR & vbCrLf & " gruppicoge.IdGruppi, "
        SR = SR & vbCrLf & " OrdineBilancio.Natura, "
        SR = SR & vbCrLf & " gruppicoge.Gruppi, "
        SR = SR & vbCrLf & " gruppicoge.Sottogruppi, "
        SR = SR & vbCrLf & " gruppicoge.category,  "
        SR = SR & vbCrLf & " gruppicoge.Number, "
        SR = SR & vbCrLf & "   gruppicoge.BudgetItem as ContoReport, "
        SR = SR & vbCrLf & "  gruppicoge.Dettagli AS Dettagli, "

        If Vero Then

            SR = SR & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If

        SR = SR & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        SR = SR & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero Then

            SR = SR & vbCrLf & ",P.idValuta "
        End If
        If Not IsNt(C_Sede) Then
            SR = SR & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        End If
        On Error GoTo Detect_Err


        SR = SR & vbCrLf & F_AreaBilONG()
        SR = SR & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        SR = SR & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        SR = SR & vbCrLf & " WHERE "
        ' A row qualifies as mastro 1 or 4 and either project 10000001 or an account listed in
        ' AreaBilOng under area 4 or 5. Because the first branch excludes exactly those accounts
        ' with NOT EXISTS, no row is counted by both branches.
        SR = SR & vbCrLf & " ( "
        SR = SR & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        SR = SR & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
        SR = SR & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"

        SR = SR & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        SR = SR & vbCrLf & "      WHERE"
        SR = SR & vbCrLf & "      ABO.idconto = P.IdConto"
        SR = SR & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        SR = SR & vbCrLf & "  ))  "
        SR = SR & vbCrLf & " ) and  "

        ' Same inclusive date range as the first branch.
        SR = SR & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        SR = SR & vbCrLf & "And " & StringaData(DataFin)

        On Error GoTo Detect_Err

        If Check3.CheckState = CheckState.Checked Then
            SR = SR & vbCrLf & " and ( EXISTS"
            SR = SR & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SR = SR & vbCrLf & "  WHERE"
            SR = SR & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SR = SR & vbCrLf & " and B.idsede = P.idsede"
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " b.idconto = " & Id_contoApertura()
            SR = SR & vbCrLf & " )))  "
        Else
            SR = SR & vbCrLf & " and (NOT EXISTS"
            SR = SR & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SR = SR & vbCrLf & "  WHERE"
            SR = SR & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SR = SR & vbCrLf & " and B.idsede = P.idsede"
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SR = SR & vbCrLf & " or"
            SR = SR & vbCrLf & " b.idconto = " & Id_contoChiusuraE()

            SR = SR & vbCrLf & " )))  "
        End If

        ' C_Progetto is applied here too. For a project above 10000001 this branch only returns
        ' its rows on AreaBilOng area 4/5 accounts.
        If Not IsNt(C_Progetto) Then
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            SR = SR & vbCrLf & "   )"
        End If

        If Not IsNt(C_Sede) Then
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " P.idsedecompetenza= " & C_Sede
            SR = SR & vbCrLf & "   )"
        End If
        On Error GoTo Detect_Err

        ' Area is grouped by AreaBilOng here, matching the column chosen in this branch's select
        ' list.
        SR = SR & vbCrLf & " GROUP BY "

        If Not IsNt(Id_Area) Then

        Else
            SR = SR & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        SR = SR & vbCrLf & " OrdineBilancio.Ordine, "
        SR = SR & vbCrLf & " OrdineBilancio.IDMacro, "
        SR = SR & vbCrLf & " gruppicoge.IdGruppi, "
        SR = SR & vbCrLf & " OrdineBilancio.Natura, "
        SR = SR & vbCrLf & " gruppicoge.Gruppi, "
        SR = SR & vbCrLf & " gruppicoge.Sottogruppi, "
        SR = SR & vbCrLf & " gruppicoge.category,  "
        SR = SR & vbCrLf & " gruppicoge.Number, "
        SR = SR & vbCrLf & "  gruppicoge.BudgetItem, "
        SR = SR & vbCrLf & "  gruppicoge.Dettagli"
        SR = SR & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero Then

            SR = SR & vbCrLf & ",P.idValuta "
        End If

        On Error GoTo Detect_Err
        ' The third branch covers the remaining mastri (2, 3 and above 4) through F_AreaBilPatr.
        ' Those mastri do not overlap the first two branches.
        SR = SR & vbCrLf & " UNION ALL SELECT "
        SR = SR & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        SR = SR & vbCrLf & "'" & DataIni & "' as Inizio , "
        SR = SR & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNt(Id_Area) Then

            SR = SR & Id_Area & " as IdAreaBil, "
        Else

            SR = SR & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        SR = SR & vbCrLf & " OrdineBilancio.Ordine, "
        SR = SR & vbCrLf & " OrdineBilancio.IDMacro, "
        SR = SR & vbCrLf & " gruppicoge.IdGruppi, "
        SR = SR & vbCrLf & " OrdineBilancio.Natura, "
        SR = SR & vbCrLf & " gruppicoge.Gruppi, "
        SR = SR & vbCrLf & " gruppicoge.Sottogruppi, "
        SR = SR & vbCrLf & " gruppicoge.category,  "
        SR = SR & vbCrLf & " gruppicoge.Number, "
        SR = SR & vbCrLf & "   gruppicoge.BudgetItem as ContoReport, "
        SR = SR & vbCrLf & "  gruppicoge.Dettagli AS Dettagli, "
        If Vero Then

            SR = SR & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If

        SR = SR & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        SR = SR & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero Then

            SR = SR & vbCrLf & ",P.idValuta "
        End If

        If Not IsNt(C_Sede) Then
            SR = SR & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        End If

        ' F_AreaBilPatr must supply the joins that define AreeBilanci, used for the area column
        ' and the GROUP BY.
        SR = SR & vbCrLf & F_AreaBilPatr()

        SR = SR & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        SR = SR & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        SR = SR & vbCrLf & " WHERE "
        ' The mastri tested here are disjoint from 1 and 4, so this branch adds no rows already
        ' counted above.
        SR = SR & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "

        SR = SR & vbCrLf & " (P.DataTransazione BETWEEN "
        ' The range start depends only on the year. If DataIni falls in an earlier year than
        ' F_DataEsercizio, the range starts at DataIni. Otherwise it starts at F_DataEsercizio,
        ' even when DataIni lies later in that year, so these totals are progressive from that
        ' date.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            SR = SR & StringaData(DataIni)
        Else
            SR = SR & StringaData(F_DataEsercizio)
        End If
        SR = SR & vbCrLf & " AND " & StringaData(DataFin)

        SR = SR & vbCrLf & " )"

        ' Same opening/closing account filter as the other branches, tied to the same Check3
        ' state.
        If Check3.CheckState = CheckState.Checked Then
            SR = SR & vbCrLf & " and ( EXISTS"
            SR = SR & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SR = SR & vbCrLf & "  WHERE"
            SR = SR & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SR = SR & vbCrLf & " and B.idsede = P.idsede"
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " b.idconto = " & Id_contoApertura()
            SR = SR & vbCrLf & " )))  "
        Else
            SR = SR & vbCrLf & " and (NOT EXISTS"
            SR = SR & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SR = SR & vbCrLf & "  WHERE"
            SR = SR & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SR = SR & vbCrLf & " and B.idsede = P.idsede"
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SR = SR & vbCrLf & " or"
            SR = SR & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SR = SR & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            SR = SR & vbCrLf & "   )"
        End If

        If Not IsNt(C_Sede) Then
            SR = SR & vbCrLf & " and ("
            SR = SR & vbCrLf & " P.idsedecompetenza= " & C_Sede
            SR = SR & vbCrLf & "   )"
        End If
        ' The grouping list is in a different order here, but grouping order does not change the
        ' totals.
        SR = SR & vbCrLf & " GROUP BY "

        SR = SR & vbCrLf & " OrdineBilancio.Ordine, "
        SR = SR & vbCrLf & " OrdineBilancio.IDMacro, "
        SR = SR & vbCrLf & " gruppicoge.IdGruppi, "
        If Not IsNt(Id_Area) Then

        Else
            SR = SR & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        SR = SR & vbCrLf & " OrdineBilancio.Natura, "
        SR = SR & vbCrLf & " gruppicoge.Gruppi, "
        SR = SR & vbCrLf & " gruppicoge.Sottogruppi, "
        SR = SR & vbCrLf & " gruppicoge.category,  "
        SR = SR & vbCrLf & " gruppicoge.Number, "
        SR = SR & vbCrLf & "  gruppicoge.BudgetItem, "
        SR = SR & vbCrLf & "  gruppicoge.Dettagli"
        SR = SR & vbCrLf & ", GruppiCogeRiclCee.conto"
        ' BExcl is grouped on only in this branch so the HAVING clause below can read it.
        SR = SR & vbCrLf & ", gruppicoge.BExcl"
        If Vero Then

            SR = SR & vbCrLf & ",P.idValuta "
        End If

        ' Only this branch drops rows. A non-zero total always stays. A zero or NULL total stays
        ' only when BExcl is not 1. If BExcl is NULL, NOT BExcl = 1 is unknown, so a zero-total
        ' row is dropped. The first two branches keep zero totals.
        SR = SR & vbCrLf & " HAVING  "

        SR = SR & vbCrLf & " ((Sum(Eurodepositi-EuroPrelievi) <>0) "
        SR = SR & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) IS NULL and NOT BExcl =1) "
        SR = SR & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) =0 and NOT BExcl =1))"

        ' Closes the parenthesis opened after "as (" at the start of the statement.
        SR = SR & vbCrLf & " ) "


        On Error GoTo Detect_Err

        ' Runs the CREATE VIEW. If it fails, the handler reports the error and execution continues
        ' with the refresh.
        cn.Execute(SR)
        ' The refresh runs after the create attempt in both cases, success or reported failure.
        CollegaTabelleLinked.RefreshLinks()

        Exit Sub
Detect_Err:
        ' Resume Next continues with the statement after the one that failed. After a failed
        ' Execute, the refresh still runs and the method then exits normally.
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Class
