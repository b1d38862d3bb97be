' Rebuilds the database view EstrazioneBilancioDonor for a period, a currency and an optional
' project, then calls CollegaTabelleLinked.RefreshLinks. StampaBilancioVerificaPr drops the view
' and builds one CREATE VIEW text from four SELECTs joined by UNION ALL. Each SELECT sums
' eurodepositi minus EuroPrelievi into Saldo over the ledger table named by NomeContabilità.
' Besides its parameters, the method reads shared form state: the filters Id_Area, C_Sede,
' C_Coord, C_Donor and C_Stato, the check boxes Check3 and Check7, and Escluso. The steps run in a
' fixed order: drop, then create, then refresh. After the input checks, an error at the create
' reaches the caller, and any other error is logged and skipped.
Partial Class Avvia_Bilanci
    Inherits Form

    ''' <summary>
    ''' DataIni, DataFin and IsoValuta are required. C_Progetto narrows all four blocks to one
    ''' project unless IsNothing.IsNt reports it as empty. In each block, the view gets one Saldo
    ''' per distinct combination of area, balance order, group and detail columns.
    ''' </summary>
    Public Sub StampaBilancioVerificaPr(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Progetto As Double, ByVal IsoValuta As String)
        ' All three required inputs are checked before any SQL is sent, so an early exit leaves
        ' the existing view in place rather than dropped.
        If IsNothing.IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNothing.IsNt(DataFin) Then
            Exit Sub
        End If
        If IsNothing.IsNt(IsoValuta) Then
            Exit Sub
        End If
        ' From here on, a runtime error jumps to errore, which logs strsql and resumes at the next
        ' statement. Only the execution of the create step uses a different handler.
        On Error GoTo errore
        Dim strsql As String
        ' The old view is dropped first because CREATE VIEW fails when a view of that name already
        ' exists. If the drop fails, for example because no such view exists yet, errore logs the
        ' drop text and the build below still runs.
        strsql = "drop view EstrazioneBilancioDonor "
        cn.Execute(strsql)
        ' The whole definition is one parenthesised query. The matching closing parenthesis is
        ' appended only after the fourth SELECT's GROUP BY.
        strsql = "Create view EstrazioneBilancioDonor as ("
        strsql = strsql & vbNewLine & " SELECT "
        ' Single quotes are doubled so the currency code stays inside one SQL string literal; an
        ' input O'K is emitted as 'O''K'. The value is a constant column, repeated identically in
        ' all four SELECTs.
        strsql = strsql & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are text columns built from Visual Basic's default Date-to-String
        ' conversion for the current culture, not from StringaData. Their format therefore follows
        ' the machine's regional settings, while the WHERE clauses use StringaData.
        strsql = strsql & vbNewLine & "'" & DataIni & "' as Inizio , "
        strsql = strsql & vbNewLine & "'" & DataFin & "' as Fine , "
        ' With an area filter, the area column is the literal Id_Area and is left out of GROUP BY.
        ' Without one, the area comes from AreeBilanci through the LEFT JOIN and is grouped, so it
        ' is NULL for accounts with no AreaBilOng row.
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & Id_Area & " as IdAreaBil, "
        Else
            strsql = strsql & vbNewLine & " AreeBilanci.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " OrdineBilancio.Ordine, "
        strsql = strsql & vbNewLine & " OrdineBilancio.IDMacro, "
        strsql = strsql & vbNewLine & " gruppicoge.IdGruppi, "
        strsql = strsql & vbNewLine & " OrdineBilancio.Natura, "
        strsql = strsql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        strsql = strsql & vbNewLine & " gruppicoge.Gruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.Sottogruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.budgetitem as Contoreport, "
        strsql = strsql & vbNewLine & " gruppicoge.Dettagli, "
        ' Saldo is deposits minus withdrawals per group key, cast to decimal(18, 2). For a key
        ' with deposits of 100.00 and withdrawals of 40.00, Saldo is 60.00. A line where either
        ' amount is NULL gives NULL, and SUM skips it.
        strsql = strsql & vbNewLine & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        ' idSedeCompetenza is a constant column. C_Sede wins when both C_Sede and C_Coord are set,
        ' and when neither is set the column does not exist in the view.
        If Not IsNothing.IsNt(C_Sede) Then
            strsql = strsql & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        ' Donor and IdStato are also constants that echo their filters and appear only when the
        ' filter is set. The view's column list therefore changes with the filters in use.
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & ", " & C_Stato & " as IdStato"
        End If
        strsql = strsql & vbNewLine & " FROM "
        ' The joins nest: OrdineBilancio is joined to gruppicoge on IDMacro first, conti is
        ' matched to that result by group, and the ledger lines, aliased P, are matched by
        ' account. These inner joins drop any line whose account has no group or order row.
        strsql = strsql & vbNewLine & "        conti INNER JOIN"
        strsql = strsql & vbNewLine & "        OrdineBilancio INNER JOIN"
        strsql = strsql & vbNewLine & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        strsql = strsql & vbNewLine & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità supplies the ledger table name and is inserted unquoted. The same name
        ' is reused in the EXISTS subqueries on transaction membership below.
        strsql = strsql & vbNewLine & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto =  P.IDConto "
        ' AreeGeografiche is joined only when C_Coord is set, because only the C_Coord condition
        ' reads IdSedePrincipale. As an INNER JOIN, it also drops lines whose IdSedeAmm has no
        ' AreeGeografiche row, even when C_Sede takes over the site condition.
        If Not IsNothing.IsNt(C_Coord) Then
            strsql = strsql & vbNewLine & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        ' AreaBilOng LEFT JOIN AreeBilanci is resolved first and then attached to P by account. If
        ' AreaBilOng lists an account under several areas, each of that account's lines is counted
        ' once per area, and each copy groups under its own IdAreaBil.
        strsql = strsql & vbNewLine & "        LEFT JOIN  AreaBilOng "
        strsql = strsql & vbNewLine & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        strsql = strsql & vbNewLine & "           ON  P.IDConto = AreaBilOng.IdConto"
        ' GruppiCogeRiclCee is optional. With no match, Conto is NULL and the row is kept.
        strsql = strsql & vbNewLine & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        strsql = strsql & vbNewLine & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        strsql = strsql & vbNewLine & " WHERE "
        ' This block takes lines whose mastro is 2, 3 or above 4, on any project or none. Mastro 1
        ' and 4 belong only to the three blocks after the first UNION ALL. For example, an account
        ' with idmastro 3 lands here, and one with idmastro 4 never does.
        strsql = strsql & vbNewLine & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        strsql = strsql & vbNewLine & " ( P.DataTransazione BETWEEN "
        ' Only this block can start later than DataIni. When DataIni falls in an earlier calendar
        ' year than F_DataEsercizio(), the range starts at DataIni; otherwise it starts at
        ' F_DataEsercizio(). For example, DataIni in year N-1 with F_DataEsercizio() in year N
        ' keeps DataIni, while both in year N start at F_DataEsercizio(). The other three blocks
        ' always start at DataIni.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            strsql = strsql & StringaData(DataIni)
        Else
            strsql = strsql & StringaData(F_DataEsercizio())
        End If
        ' BETWEEN includes both ends, so lines dated exactly on the start or end value are
        ' counted.
        strsql = strsql & vbNewLine & " AND " & StringaData(DataFin)
        strsql = strsql & vbNewLine & " )"
        ' Check3 chooses transactions by looking at the other lines with the same
        ' NumeroTransazione and idsede. When checked, it keeps only transactions that contain a
        ' line on the Id_contoApertura() account. When unchecked, it drops every transaction that
        ' contains a line on the Id_contoChiusuraP() or Id_contoChiusuraE() account. The same
        ' switch is repeated in all four blocks, so all parts of the view use the same transaction
        ' set.
        If Check3.CheckState = CheckState.Checked Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoApertura()
            strsql = strsql & vbNewLine & " )))  "
        Else
            strsql = strsql & vbNewLine & " and (NOT EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            strsql = strsql & vbNewLine & " or"
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            strsql = strsql & vbNewLine & " )))  "
        End If
        ' C_Progetto is the only filter passed as a parameter; the others are form fields. It is
        ' emitted through Visual Basic's number-to-text conversion, so a whole value such as
        ' 10000002 appears without decimals.
        If Not IsNothing.IsNt(C_Progetto) Then
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= " & C_Progetto
            strsql = strsql & vbNewLine & "   )"
        End If
        ' With C_Sede set, Check7 chooses which site column is compared: checked uses P.idsedeamm,
        ' unchecked uses P.idsedecompetenza. C_Coord takes no part in filtering whenever C_Sede is
        ' set.
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                strsql = strsql & vbNewLine & " and  ("
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Sede
                strsql = strsql & vbNewLine & "   )"
            Else
                If Escluso Then
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                Else
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                End If
            End If
        Else
            ' Without C_Sede, a C_Coord filter keeps a line when C_Coord equals any of three
            ' values: the line's competence site, its administrative site, or the IdSedePrincipale
            ' that AreeGeografiche records for that administrative site.
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & " and ("
                strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Coord
                strsql = strsql & vbNewLine & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                strsql = strsql & vbNewLine & "  Or "
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Coord
                strsql = strsql & vbNewLine & "   )"
            End If
        End If
        ' The area filter keeps only lines whose P.idprogettorendiconto is listed in
        ' AreaBilProgetti under Id_Area. Lines with no project, or a project outside the area,
        ' drop out even though the area column shows the constant Id_Area.
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & vbNewLine & " and exists ( Select idprogetto from AreaBilProgetti "
            strsql = strsql & vbNewLine & " where IdAreaBil =" & Id_Area
            strsql = strsql & vbNewLine & " and  "
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            strsql = strsql & vbNewLine & "  ) "
        End If
        ' The state filter accepts a line when either its competence site or its administrative
        ' site has idstato C_Stato in elencosedi.
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  idstato FROM  elencosedi ES  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (Es.idsede =  P.idsedecompetenza"
            strsql = strsql & vbNewLine & "          or es.idsede =  P.idsedeamm)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        ES.idstato = " & C_Stato
            strsql = strsql & vbNewLine & "   )))  "
        End If
        ' The donor test joins the line's project to its funder and compares with LIKE. A % or _
        ' in C_Donor acts as a wildcard; without them, the test is a plain match under the
        ' column's collation.
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (PR.id=  P.idprogettorendiconto)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            strsql = strsql & vbNewLine & "   )))  "
        End If
        ' The GROUP BY list repeats every non-constant SELECT column except the summed Saldo. The
        ' constant currency, date and filter columns need no grouping. A column added to the
        ' SELECT above must also be added here, or the CREATE fails.
        strsql = strsql & vbNewLine & " GROUP BY "
        ' The empty Then branch keeps the literal area value out of the grouping, so
        ' OrdineBilancio.Ordine becomes the first GROUP BY column.
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            strsql = strsql & vbNewLine & " AreeBilanci.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " OrdineBilancio.Ordine, "
        strsql = strsql & vbNewLine & " OrdineBilancio.IDMacro, "
        strsql = strsql & vbNewLine & " gruppicoge.IdGruppi, "
        strsql = strsql & vbNewLine & " OrdineBilancio.Natura, "
        strsql = strsql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        strsql = strsql & vbNewLine & " gruppicoge.Gruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.Sottogruppi, "
        ' budgetitem is grouped under its table name, because the alias Contoreport exists only in
        ' the SELECT list.
        strsql = strsql & vbNewLine & " gruppicoge.BudgetItem, "
        strsql = strsql & vbNewLine & " gruppicoge.dettagli"
        ' The four SELECTs must keep the same number, order and types of columns. The optional
        ' columns idSedeCompetenza, Donor and IdStato are added under identical conditions in
        ' every branch for that reason, so a change to one branch's column list must be repeated
        ' in all four. UNION ALL keeps identical rows: two branches producing the same grouping
        ' and the same Saldo give two rows in the view.
        strsql = strsql & vbNewLine & " UNION ALL SELECT "
        ' The leading literals match the first block's exactly, so every row of the view carries
        ' the same currency and date text whichever block produced it.
        strsql = strsql & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        strsql = strsql & vbNewLine & "'" & DataIni & "' as Inizio , "
        strsql = strsql & vbNewLine & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & Id_Area & " as IdAreaBil, "
        Else
            ' Without an area filter, this block reads IdAreaBil from AreaBilOng, the table that
            ' ties accounts to areas in the first block's join.
            strsql = strsql & vbNewLine & " AreaBilOng.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " OrdineBilancio.Ordine, "
        strsql = strsql & vbNewLine & " OrdineBilancio.IDMacro, "
        strsql = strsql & vbNewLine & " gruppicoge.IdGruppi, "
        strsql = strsql & vbNewLine & " OrdineBilancio.Natura, "
        strsql = strsql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        strsql = strsql & vbNewLine & " gruppicoge.Gruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.Sottogruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.budgetitem as Contoreport, "
        strsql = strsql & vbNewLine & " gruppicoge.Dettagli, "
        strsql = strsql & vbNewLine & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        If Not IsNothing.IsNt(C_Sede) Then
            strsql = strsql & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & ", " & C_Stato & " as IdStato"
        End If
        ' F_AreaBilONG() supplies this block's FROM clause and joins. The clauses below refer to
        ' P, conti, OrdineBilancio, gruppicoge and AreaBilOng, so the text it returns must define
        ' those names.
        strsql = strsql & vbNewLine & F_AreaBilONG()
        strsql = strsql & vbNewLine & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        strsql = strsql & vbNewLine & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        strsql = strsql & vbNewLine & " WHERE "
        strsql = strsql & vbNewLine & " ( "
        ' The second block takes mastro 1 or 4 lines on project 10000001, plus any mastro 1 or 4
        ' line whose account is in area 4 or 5. The third and fourth blocks exclude area 4/5
        ' accounts with NOT EXISTS, so no line reaches both the second and a later block.
        strsql = strsql & vbNewLine & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' A C_Progetto filter further down is ANDed with this test. With C_Progetto set to
        ' 10000001, this block returns every mastro 1 or 4 line of that project, while the third
        ' and fourth blocks return nothing because they require a project above 10000001.
        strsql = strsql & vbNewLine & " ( P.idprogettorendiconto = 10000001) ) "
        strsql = strsql & vbNewLine & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        strsql = strsql & vbNewLine & " (    SELECT  idconto FROM  AreaBilOng ABO "
        strsql = strsql & vbNewLine & "      WHERE"
        strsql = strsql & vbNewLine & "      ABO.idconto =  P.IdConto"
        strsql = strsql & vbNewLine & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        strsql = strsql & vbNewLine & "  ))  "
        strsql = strsql & vbNewLine & " ) and  "
        strsql = strsql & vbNewLine & " ( P.DataTransazione BETWEEN "
        strsql = strsql & StringaData(DataIni)
        strsql = strsql & vbNewLine & " AND " & StringaData(DataFin)
        strsql = strsql & vbNewLine & " )"
        If Check3.CheckState = CheckState.Checked Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoApertura()
            strsql = strsql & vbNewLine & " )))  "
        Else
            ' This is the same condition as the first block's NOT EXISTS. The extra parentheses
            ' around the transaction match change nothing, because AND binds before the OR grouped
            ' in the second pair.
            strsql = strsql & vbNewLine & " and (NOT EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " (B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " ) and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            strsql = strsql & vbNewLine & " or"
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            strsql = strsql & vbNewLine & " )))  "
        End If
        ' The filters from here to GROUP BY repeat the first block's, so all four parts of the
        ' view are narrowed alike. A filter changed in one block must be changed in the other
        ' three in the same way.
        If Not IsNothing.IsNt(C_Progetto) Then
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= " & C_Progetto
            strsql = strsql & vbNewLine & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                strsql = strsql & vbNewLine & " and  ("
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Sede
                strsql = strsql & vbNewLine & "   )"
            Else
                If Escluso Then
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                Else
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & " and ("
                strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Coord
                strsql = strsql & vbNewLine & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                strsql = strsql & vbNewLine & "  Or "
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Coord
                strsql = strsql & vbNewLine & "   )"
            End If
        End If
        ' Here the area test restricts projects only. A line on an area 4 or 5 account therefore
        ' passes only if its project is also listed under Id_Area.
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & vbNewLine & " and exists ( Select idprogetto from AreaBilProgetti "
            strsql = strsql & vbNewLine & " where IdAreaBil =" & Id_Area
            strsql = strsql & vbNewLine & " and  "
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            strsql = strsql & vbNewLine & "  ) "
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  idstato FROM  elencosedi ES  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (Es.idsede =  P.idsedecompetenza"
            strsql = strsql & vbNewLine & "          or es.idsede =  P.idsedeamm)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        ES.idstato = " & C_Stato
            strsql = strsql & vbNewLine & "   )))  "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (PR.id=  P.idprogettorendiconto)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            strsql = strsql & vbNewLine & "   )))  "
        End If
        ' Grouping uses AreaBilOng.IdAreaBil, the same expression as this block's area column. In
        ' every block, the grouped area expression must match the selected one.
        strsql = strsql & vbNewLine & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            strsql = strsql & vbNewLine & " AreaBilOng.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " OrdineBilancio.Ordine, "
        strsql = strsql & vbNewLine & " OrdineBilancio.IDMacro, "
        strsql = strsql & vbNewLine & " gruppicoge.IdGruppi, "
        strsql = strsql & vbNewLine & " OrdineBilancio.Natura, "
        strsql = strsql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        strsql = strsql & vbNewLine & " gruppicoge.Gruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.Sottogruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.budgetitem , "
        strsql = strsql & vbNewLine & " gruppicoge.Dettagli "
        ' The third block takes mastro 1 lines on projects numbered above 10000001. Its area comes
        ' from AreaBilProgetti, keyed by project, instead of from the account's area.
        strsql = strsql & vbNewLine & " UNION ALL SELECT "
        strsql = strsql & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        strsql = strsql & vbNewLine & "'" & DataIni & "' as Inizio , "
        strsql = strsql & vbNewLine & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & Id_Area & " as IdAreaBil, "
        Else
            strsql = strsql & vbNewLine & " AreaBilProgetti.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " OrdineBilancio.Ordine, "
        strsql = strsql & vbNewLine & " OrdineBilancio.IDMacro, "
        strsql = strsql & vbNewLine & " gruppicoge.IdGruppi, "
        strsql = strsql & vbNewLine & " OrdineBilancio.Natura, "
        strsql = strsql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        strsql = strsql & vbNewLine & " gruppicoge.Gruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.Sottogruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.budgetitem as Contoreport, "
        strsql = strsql & vbNewLine & " gruppicoge.Dettagli, "
        strsql = strsql & vbNewLine & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        If Not IsNothing.IsNt(C_Sede) Then
            strsql = strsql & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & ", " & C_Stato & " as IdStato"
        End If
        ' F_AreaBilProg() supplies this block's FROM clause. The clauses below use P, conti,
        ' OrdineBilancio, gruppicoge and AreaBilProgetti, so the text it returns must define those
        ' names.
        strsql = strsql & vbNewLine & F_AreaBilProg()
        strsql = strsql & vbNewLine & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        strsql = strsql & vbNewLine & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        strsql = strsql & vbNewLine & " WHERE "
        ' Only mastro 1 is kept here. Mastro 4 lines on the same projects go to the fourth block,
        ' which totals them per project instead of per account group.
        strsql = strsql & vbNewLine & " (conti.idmastro = 1 ) and  "
        ' Taken with the second block's test, a mastro 1 or 4 line whose project is below 10000001
        ' or NULL, and whose account is not in area 4 or 5, meets none of the three conditions and
        ' appears in no block.
        strsql = strsql & vbNewLine & "( P.idprogettorendiconto > 10000001) and "
        strsql = strsql & vbNewLine & " ( P.DataTransazione BETWEEN "
        strsql = strsql & StringaData(DataIni)
        strsql = strsql & vbNewLine & " AND " & StringaData(DataFin)
        strsql = strsql & vbNewLine & " )"
        strsql = strsql & vbNewLine & " and not ( EXISTS"
        strsql = strsql & vbNewLine & " (SELECT  idconto FROM  AreaBilOng ABO "
        strsql = strsql & vbNewLine & "  WHERE"
        strsql = strsql & vbNewLine & " ABO.idconto =  P.IdConto"
        strsql = strsql & vbNewLine & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        strsql = strsql & vbNewLine & " ))  "
        If Check3.CheckState = CheckState.Checked Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoApertura()
            strsql = strsql & vbNewLine & " )))  "
        Else
            strsql = strsql & vbNewLine & " and (NOT EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " (B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " ) and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            strsql = strsql & vbNewLine & " or"
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            strsql = strsql & vbNewLine & " )))  "
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= " & C_Progetto
            strsql = strsql & vbNewLine & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                strsql = strsql & vbNewLine & " and  ("
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Sede
                strsql = strsql & vbNewLine & "   )"
            Else
                If Escluso Then
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                Else
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & " and ("
                strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Coord
                strsql = strsql & vbNewLine & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                strsql = strsql & vbNewLine & "  Or "
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Coord
                strsql = strsql & vbNewLine & "   )"
            End If
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & vbNewLine & " and exists ( Select idprogetto from AreaBilProgetti "
            strsql = strsql & vbNewLine & " where IdAreaBil =" & Id_Area
            strsql = strsql & vbNewLine & " and  "
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            strsql = strsql & vbNewLine & "  ) "
            ' The extra test on the joined AreaBilProgetti row keeps only its Id_Area row. A
            ' project listed under several areas is then counted once instead of once per area.
            strsql = strsql & vbNewLine & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  idstato FROM  elencosedi ES  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (Es.idsede =  P.idsedecompetenza"
            strsql = strsql & vbNewLine & "          or es.idsede =  P.idsedeamm)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        ES.idstato = " & C_Stato
            strsql = strsql & vbNewLine & "   )))  "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (PR.id=  P.idprogettorendiconto)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            strsql = strsql & vbNewLine & "   )))  "
        End If
        strsql = strsql & vbNewLine & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            strsql = strsql & vbNewLine & " AreaBilProgetti.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " OrdineBilancio.Ordine, "
        strsql = strsql & vbNewLine & " OrdineBilancio.IDMacro, "
        strsql = strsql & vbNewLine & " gruppicoge.IdGruppi, "
        strsql = strsql & vbNewLine & " OrdineBilancio.Natura, "
        strsql = strsql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        strsql = strsql & vbNewLine & " gruppicoge.Gruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.Sottogruppi, "
        strsql = strsql & vbNewLine & " gruppicoge.budgetitem , "
        strsql = strsql & vbNewLine & " gruppicoge.Dettagli "
        ' The fourth block turns project costs into one summary row per project. Every descriptive
        ' column is a constant except Dettagli, which is the project's titolobreve.
        strsql = strsql & vbNewLine & " UNION ALL SELECT "
        strsql = strsql & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        strsql = strsql & vbNewLine & "'" & DataIni & "' as Inizio , "
        strsql = strsql & vbNewLine & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & Id_Area & " as IdAreaBil, "
        Else
            strsql = strsql & vbNewLine & " AreaBilProgetti.IdAreaBil, "
        End If
        ' A UNION takes its column names from the first SELECT, so Expr1 appears in the view as
        ' IDMacro and these aliases have no effect. The constants 2, 4 and 'A' must convert to the
        ' types of Ordine, IDMacro and IdGruppi in the first block.
        strsql = strsql & vbNewLine & " 2 as ordine, "
        strsql = strsql & vbNewLine & " 4 as Expr1, "
        strsql = strsql & vbNewLine & " 'A' as IdGruppi, "
        strsql = strsql & vbNewLine & " 'Oneri Progetti' as Natura, "
        strsql = strsql & vbNewLine & " 'Oneri Progetti' as Conto, "
        strsql = strsql & vbNewLine & " 'Oneri Progetti' as Gruppi, "
        strsql = strsql & vbNewLine & " 'Oneri Progetti' as Sottogruppi, "
        strsql = strsql & vbNewLine & " 'A'  as Contoreport, "
        ' Progetti comes from a LEFT JOIN, so lines whose project has no progetti row get a NULL
        ' Dettagli and are summed together into one row per area.
        strsql = strsql & vbNewLine & " Progetti.titolobreve AS Dettagli, "
        strsql = strsql & vbNewLine & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        If Not IsNothing.IsNt(C_Sede) Then
            strsql = strsql & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & ", " & C_Stato & " as IdStato"
        End If
        ' This block writes its own FROM clause with the same nested joins as the first block,
        ' then attaches progetti and AreaBilProgetti through the line's project.
        strsql = strsql & vbNewLine & " FROM "
        strsql = strsql & vbNewLine & "        conti INNER JOIN"
        strsql = strsql & vbNewLine & "        OrdineBilancio INNER JOIN"
        strsql = strsql & vbNewLine & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        strsql = strsql & vbNewLine & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        strsql = strsql & vbNewLine & "        INNER JOIN " & NomeContabilità & "  P ON  conti.IdConto =  P.IDConto "
        If Not IsNothing.IsNt(C_Coord) Then
            strsql = strsql & vbNewLine & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        strsql = strsql & vbNewLine & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto "
        ' AreaBilProgetti is joined on the project. Without an area filter, a project listed under
        ' two areas has its lines counted twice, once under each IdAreaBil.
        strsql = strsql & vbNewLine & "        LEFT JOIN  AreaBilProgetti "
        strsql = strsql & vbNewLine & "        ON  P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        strsql = strsql & vbNewLine & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        strsql = strsql & vbNewLine & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        strsql = strsql & vbNewLine & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        strsql = strsql & vbNewLine & " WHERE "
        ' This keeps mastro 4 only, on projects above 10000001 with accounts outside areas 4 and
        ' 5: the same selection as the third block, but for mastro 4 instead of mastro 1.
        strsql = strsql & vbNewLine & " ( conti.idmastro = 4) and  "
        strsql = strsql & vbNewLine & "( P.idprogettorendiconto > 10000001) and "
        strsql = strsql & vbNewLine & " ( P.DataTransazione BETWEEN "
        strsql = strsql & StringaData(DataIni)
        strsql = strsql & vbNewLine & " AND " & StringaData(DataFin)
        strsql = strsql & vbNewLine & " )"
        strsql = strsql & vbNewLine & " and not ( EXISTS"
        strsql = strsql & vbNewLine & " (SELECT  idconto FROM  AreaBilOng ABO "
        strsql = strsql & vbNewLine & "  WHERE"
        strsql = strsql & vbNewLine & " ABO.idconto =  P.IdConto"
        strsql = strsql & vbNewLine & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        strsql = strsql & vbNewLine & " ))  "
        If Check3.CheckState = CheckState.Checked Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoApertura()
            strsql = strsql & vbNewLine & " )))  "
        Else
            strsql = strsql & vbNewLine & " and (NOT EXISTS"
            strsql = strsql & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            strsql = strsql & vbNewLine & "  WHERE"
            strsql = strsql & vbNewLine & " (B.NumeroTransazione =  P.NumeroTransazione"
            strsql = strsql & vbNewLine & " and B.idsede =  P.idsede"
            strsql = strsql & vbNewLine & " ) and ("
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            strsql = strsql & vbNewLine & " or"
            strsql = strsql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            strsql = strsql & vbNewLine & " )))  "
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            strsql = strsql & vbNewLine & " and ("
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= " & C_Progetto
            strsql = strsql & vbNewLine & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                strsql = strsql & vbNewLine & " and  ("
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Sede
                strsql = strsql & vbNewLine & "   )"
            Else
                If Escluso Then
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                Else
                    strsql = strsql & vbNewLine & " and ("
                    strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    strsql = strsql & vbNewLine & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                strsql = strsql & vbNewLine & " and ("
                strsql = strsql & vbNewLine & " P.idsedecompetenza= " & C_Coord
                strsql = strsql & vbNewLine & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                strsql = strsql & vbNewLine & "  Or "
                strsql = strsql & vbNewLine & " P.idsedeamm= " & C_Coord
                strsql = strsql & vbNewLine & "   )"
            End If
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            strsql = strsql & vbNewLine & " and exists ( Select idprogetto from AreaBilProgetti "
            strsql = strsql & vbNewLine & " where IdAreaBil =" & Id_Area
            strsql = strsql & vbNewLine & " and  "
            strsql = strsql & vbNewLine & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            strsql = strsql & vbNewLine & "  ) "
            ' As in the third block, the area filter also pins the joined AreaBilProgetti row to
            ' Id_Area, so each project's lines are counted once.
            strsql = strsql & vbNewLine & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  idstato FROM  elencosedi ES  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (Es.idsede =  P.idsedecompetenza"
            strsql = strsql & vbNewLine & "          or es.idsede =  P.idsedeamm)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        ES.idstato = " & C_Stato
            strsql = strsql & vbNewLine & "   )))  "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            strsql = strsql & vbNewLine & " and ( EXISTS"
            strsql = strsql & vbNewLine & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            strsql = strsql & vbNewLine & "    WHERE"
            strsql = strsql & vbNewLine & "       (PR.id=  P.idprogettorendiconto)"
            strsql = strsql & vbNewLine & "       and ("
            strsql = strsql & vbNewLine & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            strsql = strsql & vbNewLine & "   )))  "
        End If
        ' Grouping by titolobreve rather than by project id merges two projects with the same
        ' short title into one row with their combined Saldo.
        strsql = strsql & vbNewLine & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            strsql = strsql & vbNewLine & " AreaBilProgetti.IdAreaBil, "
        End If
        strsql = strsql & vbNewLine & " Progetti.titolobreve  "
        ' Closes the parenthesis opened after AS at the start of the CREATE VIEW text.
        strsql = strsql & vbNewLine & " ) "
        ' Only the execution of the create uses erroreCrea, so a failure there goes to the caller
        ' instead of being resumed. The general handler is restored right after.
        On Error GoTo erroreCrea
        cn.Execute(strsql)
        On Error GoTo errore
        ' CollegaTabelleLinked.RefreshLinks is reached only after the new view has been created.
        CollegaTabelleLinked.RefreshLinks()
        ' Exit Sub keeps normal flow from falling into the handler labels below.
        Exit Sub
erroreCrea:
        ' The create text is logged and the error is passed on to the caller.
        SalvaInTxtComando(strsql)
        Err.Raise(Err.Number, Err.Source, Err.Description)
errore:
        ' strsql holds whatever was last assigned when the error happened. That is the drop text
        ' for a failed drop, the full create text for a failed refresh, or a half-built statement
        ' if a helper call fails during assembly.
        SalvaInTxtComando(strsql)
        ' Resume Next continues at the statement after the one that failed. A failure at the
        ' create is handled above and reaches the caller instead.
        Resume Next
    End Sub
End Class
