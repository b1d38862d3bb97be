' Builds and runs the SQL that recreates the view EstrazioneBilancioRpt as a balance extraction
' made of three SELECTs joined by UNION, all over the ledger table whose name is in
' NomeContabilità (aliased P). The steps run in a fixed order: drop the old view, assemble the
' whole CREATE VIEW text in StringaSql, then run it through cn.Execute. The three blocks share the
' same optional columns and the same filters, driven by the parameters and by module-level state
' (Escluso, StringaUtile, Id_Area, Id_LinguaClient). The filters cover station, opening or closing
' transactions, project, area and donor. Each block sums DareBLoco minus AvereBLoco per group and
' drops groups whose sum is zero.
Partial Module GestioneBilanci

    ''' <summary>
    ''' The Check flags are compared only against 1 or 0. Check1=1 sets Escluso. Check2=1 limits the
    ''' station filter to the competence column. Check3=1 switches from excluding closing
    ''' transactions to keeping only opening ones. Check7=1 forces the administrative-station forms
    ''' of the filter.
    ''' </summary>
    Public Sub StampaBilancioValPdCVerificaPro(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer,
                                               ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' Returns without touching the database when either date or the currency code is judged
        ' empty by IsNothing.IsNt, so the existing view is left in place in those cases.
        If IsNothing.IsNt(DataIni) Then
            Exit Sub
        End If


        If IsNothing.IsNt(DataFin) Then
            Exit Sub
        End If

        If IsNothing.IsNt(IsoValuta) Then
            Exit Sub
        End If

        ' Any error before the final create resumes at the next statement. On the first run the drop fails
        ' because the view does not exist yet, and the build still goes on to create it.
        On Error GoTo chiudi
        Dim StringaSql As String
        ' The drop runs through EseguiSqlComm while the resume-next handler is active, so a
        ' missing view does not stop the rebuild that follows.
        StringaSql = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(StringaSql)

        ' Escluso is module-level state, so it is reset on every call and is not carried over from
        ' a previous run; it is true only when Check1 is 1.
        Escluso = False

        If Check1 = 1 Then
            'includi i record esclusi da rendiconti
            Escluso = True
        End If

        ' The parenthesis opened here stays open through all three UNION blocks and is closed only
        ' just before execution.
        StringaSql = "Create view EstrazioneBilancioRpt as ("

        'conti Oneri e Proventi
        StringaSql += vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Single quotes in the currency code are doubled so the value stays one SQL string
        ' literal; the same treatment is applied to C_Donor wherever it is embedded.
        StringaSql += vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use Visual Basic's default Date-to-String conversion, which follows the
        ' current culture, while the WHERE clauses format the same dates through StringaData.
        StringaSql += vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql += vbCrLf & "'" & DataFin & "' as Fine , "
        StringaSql += vbCrLf & " 2 as Ordine, "
        StringaSql += vbCrLf & " 4 as IDMacro, "
        StringaSql += vbCrLf & " 'A' as IdGruppi, "
        ' Only the exact value "EN" selects the English labels; any other language code falls back
        ' to the Italian ones, and all four label columns get the same text.
        If Id_LinguaClient = "EN" Then
            StringaSql += vbCrLf & " 'Expenditures for cofin-projects' as Natura, "
            StringaSql += vbCrLf & "  'Expenditures for cofin-projects' as  Conto, "
            StringaSql += vbCrLf & " 'Expenditures for cofin-projects' as Gruppi, "
            StringaSql += vbCrLf & " 'Expenditures for cofin-projects' as Sottogruppi, "
        Else
            StringaSql += vbCrLf & " 'Oneri Progetto' as Natura, "
            StringaSql += vbCrLf & "  'Oneri Progetto' as  Conto, "
            StringaSql += vbCrLf & " 'Oneri Progetto' as Gruppi, "
            StringaSql += vbCrLf & " 'Oneri Progetto' as Sottogruppi, "
        End If

        StringaSql += vbCrLf & " 'A' as Contoreport, "

        ' Because this block groups only by Progetti.titolobreve (plus the optional ids), all
        ' matching ledger rows of one project collapse into a single line named after the
        ' project's short title.
        StringaSql += vbCrLf & " Progetti.titolobreve AS NomeConto, "

        ' Saldo is debit minus credit rounded to two decimals; for example, debits 150.00 and
        ' credits 40.00 give 110.00, and a group netting to 0 is removed by the HAVING clause.
        StringaSql += vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        ' Each optional column added here must also be added, in the same order, in the other two
        ' blocks, or the UNION would fail on mismatched column counts; the two P columns are also
        ' added to GROUP BY below.
        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", P.idsedecompetenza"
        End If


        ' Id_Sede, Donor, IdStato and idAreaBil are constant values echoed into every row, so they
        ' need no GROUP BY entry.
        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql += vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql += vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' Id_Area is not a parameter but module-level state, so the area column and the area
        ' filter depend on whatever a caller set before this call.
        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql += vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        StringaSql += vbCrLf & " FROM "
        StringaSql += vbCrLf & "        conti INNER JOIN"
        StringaSql += vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSql += vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSql += vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name is spliced in directly, and the same table is reused as alias B in
        ' the opening/closing subqueries further down.
        StringaSql += vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' A LEFT JOIN keeps ledger rows whose idprogettorendiconto matches no project; those rows
        ' are grouped under a NULL title.
        StringaSql += vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto "

        ' The LEFT JOIN keeps groups that have no reclassification row; in the second and third
        ' blocks their Conto column is then NULL.
        StringaSql += vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql += vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        StringaSql += vbCrLf & " WHERE "

        ' This block takes only mastro 4 accounts whose idprogetto is greater than 10000001. The
        ' second block takes mastro 4 rows only where idprogetto equals 10000001, so the two
        ' blocks never share a mastro 4 row.
        StringaSql += vbCrLf & " ( conti.idmastro = 4) and  "
        StringaSql += vbCrLf & "( P.idprogetto > 10000001) and "
        StringaSql += vbCrLf & " P.DataTransazione Between "
        ' Both ends of the BETWEEN are inclusive and are formatted by StringaData, whose output is
        ' spliced in without added quotes.
        StringaSql += StringaData(DataIni)
        StringaSql += vbCrLf & " And "
        StringaSql += StringaData(DataFin)

        ' A set C_Stato takes precedence: when both C_Stato and C_Sede are given, only the C_Stato
        ' fragment is applied and C_Sede serves only as a column.
        If Not IsNothing.IsNt(C_Stato) Then
            If (Check7 = 0) And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    ' StringaUtile is module-level, so the fragment built here overwrites any
                    ' earlier value; it is used right away and is rebuilt in each block.
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSql += vbCrLf & " and "
                    StringaSql += vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    ' This branch is reached when Check7 is 1 or Escluso is true. The inner IsNt
                    ' checks repeat the outer test and always pass here.
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSql += vbCrLf & " and "
                    StringaSql += vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                ' With Escluso or Check7=1, rows match only on the administrative station.
                ' Otherwise they match on the competence station and, unless Check2 is 1, also on
                ' the administrative station. For example, C_Sede=5 with Check2=0 yields
                ' idsedecompetenza=5 or idsedeamm=5.
                If (Escluso Or Check7 = 1) Then
                    StringaSql += vbCrLf & " and ("
                    StringaSql += vbCrLf & " P.idsedeamm= " & C_Sede
                    StringaSql += vbCrLf & "   )"
                Else
                    StringaSql += vbCrLf & " and ("
                    StringaSql += vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        StringaSql += vbCrLf & "  Or "
                        StringaSql += vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSql += vbCrLf & "   )"
                End If

            End If
        End If

        If Escluso = True Then
            ' No connector is added before this fragment, so the text returned by ESoloLocoRifatta
            ' is joined exactly as returned.
            StringaSql += StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        ' The subquery links rows of the same transaction through both NumeroTransazione and
        ' idsede. With Check3=1, a row is kept only if its transaction also posts to the account
        ' from Id_contoApertura().
        If Check3 = 1 Then
            StringaSql += vbCrLf & " and ( EXISTS"
            StringaSql += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql += vbCrLf & "  WHERE"
            StringaSql += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql += vbCrLf & " and B.idsede =  P.idsede"
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql += vbCrLf & " )))  "
        Else
            ' With Check3 not 1, a row is dropped when any line of its transaction posts to either
            ' account returned by Id_contoChiusuraP() or Id_contoChiusuraE().
            StringaSql += vbCrLf & " and (NOT EXISTS"
            StringaSql += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql += vbCrLf & "  WHERE"
            StringaSql += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql += vbCrLf & " and B.idsede =  P.idsede"
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql += vbCrLf & " or"
            StringaSql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql += vbCrLf & " )))  "
        End If

        ' The project filter tests idprogettorendiconto, the same column that is selected and
        ' grouped on, not P.idprogetto used in the block's base condition.
        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql += vbCrLf & "   )"
        End If

        ' The area filter keeps a row only if its reporting project is listed in AreaBilProgetti
        ' under Id_Area.
        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql += vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql += vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql += vbCrLf & " and  "
            StringaSql += vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql += vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql += vbCrLf & " and ( EXISTS"
            StringaSql += vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql += vbCrLf & "    WHERE"
            StringaSql += vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSql += vbCrLf & "       and ("
            ' C_Donor is matched with LIKE, so any % or _ in the value acts as a wildcard rather
            ' than a literal character.
            StringaSql += vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql += vbCrLf & "   )))  "
        End If

        ' The GROUP BY must list the same optional P columns that were added to the SELECT list
        ' above, in any order, or SQL Server rejects the view.
        StringaSql += vbCrLf & " GROUP BY "
        StringaSql += vbCrLf & " Progetti.titolobreve "

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", P.idsedecompetenza"
        End If

        ' The HAVING clause repeats the sum without the cast, so zero is tested on the unrounded
        ' total.
        StringaSql += vbCrLf & " having not Sum(DareBLoco-AvereBLoco)=0 "

        'conti Patrimonio
        StringaSql += vbCrLf & " UNION SELECT  TOP (100) PERCENT "
        StringaSql += vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSql += vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql += vbCrLf & "'" & DataFin & "' as Fine , "
        ' In this block and the next, the ordering and grouping columns come from OrdineBilancio
        ' and gruppicoge instead of the fixed labels of the first block.
        StringaSql += vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql += vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql += vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql += vbCrLf & " OrdineBilancio.Natura, "


        StringaSql += vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql += vbCrLf & " gruppicoge.Gruppi, "
        StringaSql += vbCrLf & " gruppicoge.Sottogruppi, "
        ' BudgetItem becomes Contoreport and Dettagli becomes NomeConto, so the three blocks line
        ' up by position under the column names set in the first SELECT.
        StringaSql += vbCrLf & " gruppicoge.BudgetItem as Contoreport, "

        StringaSql += vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        StringaSql += vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql += vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql += vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql += vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        StringaSql += vbCrLf & " FROM "
        StringaSql += vbCrLf & "        conti INNER JOIN"
        StringaSql += vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSql += vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSql += vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        StringaSql += vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        StringaSql += vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql += vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        StringaSql += vbCrLf & " WHERE "

        ' The parentheses group both mastro cases before the date condition is joined with AND;
        ' without them the date filter would bind only to the second case.
        StringaSql += vbCrLf & " ((conti.idmastro = 1  and  "
        StringaSql += vbCrLf & " P.idprogetto=10000001)  or "
        StringaSql += vbCrLf & " ( conti.idmastro = 4 and  "
        StringaSql += vbCrLf & " P.idprogetto=10000001))  and "
        StringaSql += vbCrLf & " P.DataTransazione Between "
        StringaSql += StringaData(DataIni)
        StringaSql += vbCrLf & " And "
        StringaSql += StringaData(DataFin)

        ' The station, opening/closing, project, area and donor filters below repeat those of the
        ' first block, so a change to one block usually has to be mirrored in the other two.
        If Not IsNothing.IsNt(C_Stato) Then
            If (Check7 = 0) And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSql += vbCrLf & " and "
                    StringaSql += vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSql += vbCrLf & " and "
                    StringaSql += vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If (Escluso Or Check7 = 1) Then
                    StringaSql += vbCrLf & " and ("
                    StringaSql += vbCrLf & " P.idsedeamm= " & C_Sede
                    StringaSql += vbCrLf & "   )"
                Else
                    StringaSql += vbCrLf & " and ("
                    StringaSql += vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        StringaSql += vbCrLf & "  Or "
                        StringaSql += vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSql += vbCrLf & "   )"
                End If

            End If
        End If

        If Escluso = True Then
            StringaSql += StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        If Check3 = 1 Then
            StringaSql += vbCrLf & " and ( EXISTS"
            StringaSql += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql += vbCrLf & "  WHERE"
            StringaSql += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql += vbCrLf & " and B.idsede =  P.idsede"
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql += vbCrLf & " )))  "
        Else
            StringaSql += vbCrLf & " and (NOT EXISTS"
            StringaSql += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql += vbCrLf & "  WHERE"
            StringaSql += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql += vbCrLf & " and B.idsede =  P.idsede"
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql += vbCrLf & " or"
            StringaSql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql += vbCrLf & " )))  "
        End If


        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql += vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql += vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql += vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql += vbCrLf & " and  "
            StringaSql += vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql += vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql += vbCrLf & " and ( EXISTS"
            StringaSql += vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql += vbCrLf & "    WHERE"
            StringaSql += vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSql += vbCrLf & "       and ("
            StringaSql += vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql += vbCrLf & "   )))  "
        End If


        ' Every non-aggregated selected column appears here, so each distinct combination of
        ' order, group, reclassification and detail yields its own line.
        StringaSql += vbCrLf & " GROUP BY "
        StringaSql += vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql += vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql += vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql += vbCrLf & " OrdineBilancio.Natura, "

        StringaSql += vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql += vbCrLf & " gruppicoge.Gruppi, "
        StringaSql += vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql += vbCrLf & " gruppicoge.BudgetItem, "

        StringaSql += vbCrLf & " gruppicoge.Dettagli "

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", P.idsedecompetenza"
        End If

        ' Zero-balance groups are dropped in this block exactly as in the first.
        StringaSql += vbCrLf & " having not Sum(DareBLoco-AvereBLoco)=0 "


        'Totale arrivo al netto oneri dei progetti
        StringaSql += vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        StringaSql += vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSql += vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql += vbCrLf & "'" & DataFin & "' as Fine , "
        StringaSql += vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql += vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql += vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql += vbCrLf & " OrdineBilancio.Natura, "


        StringaSql += vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql += vbCrLf & " gruppicoge.Gruppi, "
        StringaSql += vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql += vbCrLf & " gruppicoge.BudgetItem as Contoreport, "

        StringaSql += vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        StringaSql += vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql += vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql += vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql += vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        StringaSql += vbCrLf & " FROM "
        StringaSql += vbCrLf & "        conti INNER JOIN"
        StringaSql += vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSql += vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSql += vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        StringaSql += vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        StringaSql += vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql += vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        StringaSql += vbCrLf & " WHERE "

        ' This block covers every mastro except 1 and 4 and has no idprogetto condition, unlike
        ' the two blocks above.
        StringaSql += vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "

        StringaSql += vbCrLf & " ( P.DataTransazione BETWEEN "
        ' The start of the range is widened here. If DataIni falls in an earlier year than
        ' F_DataEsercizio(), the range starts at DataIni. Otherwise it starts at
        ' F_DataEsercizio(), so a DataIni later in the same year still sums from
        ' F_DataEsercizio().
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            StringaSql += StringaData(DataIni)
        Else
            StringaSql += StringaData(F_DataEsercizio())
        End If

        ' The range ends at DataFin as in the other blocks, so these totals run from that start to
        ' the report's end date rather than covering only the requested period.
        StringaSql += vbCrLf & " AND " & StringaData(DataFin)
        StringaSql += vbCrLf & " )"


        If Not IsNothing.IsNt(C_Stato) Then
            If (Check7 = 0) And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSql += vbCrLf & " and "
                    StringaSql += vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSql += vbCrLf & " and "
                    StringaSql += vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If (Escluso Or Check7 = 1) Then
                    StringaSql += vbCrLf & " and ("
                    StringaSql += vbCrLf & " P.idsedeamm= " & C_Sede
                    StringaSql += vbCrLf & "   )"
                Else
                    StringaSql += vbCrLf & " and ("
                    StringaSql += vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        StringaSql += vbCrLf & "  Or "
                        StringaSql += vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSql += vbCrLf & "   )"
                End If

            End If
        End If

        ' Escluso still holds the value set at the top, so the same fragment is appended to every
        ' block.
        If Escluso = True Then
            StringaSql += StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        If Check3 = 1 Then
            StringaSql += vbCrLf & " and ( EXISTS"
            StringaSql += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql += vbCrLf & "  WHERE"
            StringaSql += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql += vbCrLf & " and B.idsede =  P.idsede"
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql += vbCrLf & " )))  "
        Else
            StringaSql += vbCrLf & " and (NOT EXISTS"
            StringaSql += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql += vbCrLf & "  WHERE"
            StringaSql += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql += vbCrLf & " and B.idsede =  P.idsede"
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql += vbCrLf & " or"
            StringaSql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql += vbCrLf & " )))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & " and ("
            StringaSql += vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql += vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql += vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql += vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql += vbCrLf & " and  "
            StringaSql += vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql += vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql += vbCrLf & " and ( EXISTS"
            StringaSql += vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql += vbCrLf & "    WHERE"
            StringaSql += vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSql += vbCrLf & "       and ("
            StringaSql += vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql += vbCrLf & "   )))  "
        End If

        ' The GROUP BY list matches the second block, so rows from the two blocks with equal keys
        ' remain separate lines in the view. UNION collapses only rows that are identical in every
        ' column, Saldo included.
        StringaSql += vbCrLf & " GROUP BY "
        StringaSql += vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql += vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql += vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql += vbCrLf & " OrdineBilancio.Natura, "

        StringaSql += vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql += vbCrLf & " gruppicoge.Gruppi, "
        StringaSql += vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql += vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql += vbCrLf & " gruppicoge.Dettagli"

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql += vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql += vbCrLf & ", P.idsedecompetenza"
        End If

        StringaSql += vbCrLf & " having not Sum(DareBLoco-AvereBLoco)=0 "

        ' This closes the parenthesis opened after "Create view EstrazioneBilancioRpt as".
        StringaSql += vbCrLf & " ) "

        On Error GoTo 0
        ' The handler is switched off just before this call, so the whole statement, up to three
        ' SELECTs with all their filters, runs as one CREATE VIEW, and a failure reaches the
        ' caller.
        cn.Execute(StringaSql)

        Exit Sub
' Errors before the final create are resumed past. An error in the final create reaches the
' caller.
chiudi:
        Resume Next
    End Sub

End Module
