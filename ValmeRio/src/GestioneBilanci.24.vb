' Builds the SQL Server view EstrazioneBilancioRpt, which sums ledger movements per account group
' for a period and a currency, and recreates it in the database. StampaBilancioSintesiPdCAgenzia
' drops the old view, then builds one CREATE VIEW statement as a string and runs it through
' EseguiSqlComm. The statement joins three SELECTs with UNION ALL, and each reads the ledger table
' named by NomeContabilità under the alias P. All three apply the same optional filters for state,
' site, opening or closing transactions, project, area and donor. Id_Area, NomeContabilità and
' F_DataEsercizio are declared outside the method and must be set before the call; Escluso and
' StringaUtile are written along the way.
Imports System.Data.SqlClient
Imports System.Math

Partial Module GestioneBilanci


    ''' <summary>
    ''' Check1 = 1 turns on Escluso, Check7 = 1 limits site filters to the administrative site,
    ''' Check2 = 1 drops the administrative-site alternative from the site filter, and Check3 = 1
    ''' keeps only transactions tied to the opening account. Each criterion left empty removes both
    ''' its filter and its extra output columns.
    ''' </summary>
    Sub StampaBilancioSintesiPdCAgenzia(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double,
                                        ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer,
                                        ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Double,
                                        ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' If IsNt reports a missing start date, end date or currency, the method returns before
        ' any SQL runs, so the existing view is left untouched.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub
        ' From here on, any runtime error resumes at the next statement through lbl_false, so no
        ' failure reaches the caller.
        On Error GoTo lbl_false

        Dim Sql As String
        ' The drop must come first because CREATE VIEW fails when the name already exists. If the
        ' view is absent, the drop raises an error and the handler simply moves on.
        Sql = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(Sql)

        ' Escluso is set here, before any SQL is built, because all three SELECTs read it for both
        ' the site filter and the ESoloLocoRifatta clause.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        ' First SELECT: project movements on accounts with idmastro 1 or 4, grouped by balance
        ' area through the project-to-area table AreaBilProgetti.
        Sql = "Create view EstrazioneBilancioRpt as ("
        Sql = Sql & vbCrLf & " SELECT  TOP (100) PERCENT "
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use VB's default Date-to-String conversion, not StringaData, so their
        ' text follows the current culture. Only the WHERE ranges use StringaData.
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "
        ' With an area chosen, the area id is written as a literal column and left out of GROUP
        ' BY, which collapses all areas into one row set labelled with Id_Area.
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro as IdMacroCee,"
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli, "
        ' Saldo is deposits minus withdrawals per group, rounded to two decimals. For example,
        ' deposits of 150.00 and withdrawals of 40.50 give 109.50.
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        ' Project and site add real columns that must also appear in the GROUP BY block below.
        ' Id_Sede, Donor and IdStato are literals and need no grouping.
        If IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If IsNt(C_Donor) = False Then Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If IsNt(C_Stato) = False Then Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        Sql = Sql & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità is pasted in as a table name, so it must hold a valid table or view
        ' name.
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON " & " conti.IdConto = " & " P.IDConto "
        ' Without an area filter, a project linked to several areas gives one group per area. A
        ' project with no area gives a null IdAreaBil.
        Sql = Sql & vbCrLf & "        LEFT JOIN " & " AreaBilProgetti "
        Sql = Sql & vbCrLf & "        ON " & " P.idprogettorendiconto" & " = " & "AreaBilProgetti.Idprogetto"
        Sql = Sql & vbCrLf & "        LEFT JOIN " & " AreeBilanci " & "ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        ' A LEFT JOIN keeps groups that have no reclassification row; for those groups idgroup and
        ' conto come out null.
        Sql = Sql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & " WHERE "
        ' Rows for project 10000001, and accounts that AreaBilOng maps to area 4 or 5, are kept
        ' out here because the second SELECT counts them. This keeps the first two parts from
        ' adding the same movement twice.
        Sql = Sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Sql = Sql & vbCrLf & "( P.idprogettorendiconto > 10000001) and "
        Sql = Sql & vbCrLf & " P.DataTransazione Between "
        Sql = Sql & StringaData(DataIni)
        Sql = Sql & vbCrLf & " And "
        Sql = Sql & StringaData(DataFin)
        Sql = Sql & vbCrLf & " and not ( EXISTS"
        Sql = Sql & vbCrLf & " (SELECT " & " idconto FROM " & " AreaBilOng ABO "
        Sql = Sql & vbCrLf & "  WHERE"
        Sql = Sql & vbCrLf & " ABO.idconto = " & " P.IdConto"
        Sql = Sql & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Sql = Sql & vbCrLf & " ))  "

        ' With a state given, the predicate text comes from SediBilAmm, or from SediBilSoloAmm
        ' when Check7 is 1 or Escluso is set. Both receive the alias "P" so their text refers to
        ' this ledger.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' Site filter without a state. For example, C_Sede = 3 with Check2 = 0, Check7 = 0 and
            ' Escluso off gives "(P.idsedecompetenza= 3 Or P.idsedeamm= 3)". With Check2 = 1 only
            ' the competence site is tested.
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql & vbCrLf & "   )"
                End If
            End If
        End If

        ' The ESoloLocoRifatta text is appended with no " and " in front, so it must start with
        ' its own connective.
        If Escluso = True Then
            Sql = Sql & ESoloLocoRifatta(C_Sede)
        End If

        ' Check3 = 1 keeps only transactions with a line on the Id_contoApertura account.
        ' Otherwise, transactions with a line on either closing account are dropped. The match
        ' uses NumeroTransazione and idsede together, so the same number at another site does not
        ' count.
        If Check3 = 1 Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT " & " numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & " P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & " P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT " & " numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & " P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & " P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If

        ' C_Progetto is also selected and grouped above, so with a project the result carries one
        ' row per group for that project.
        If IsNt(C_Progetto) = False Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If

        ' The EXISTS keeps only projects in the area, and the extra equality on
        ' AreaBilProgetti.IdAreaBil keeps only the join row for that area. Without it, a project
        ' linked to several areas would be summed once per link.
        If IsNt(Id_Area) = False Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & vbCrLf & " P.idprogettorendiconto=" & " AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
            Sql = Sql & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' The donor text is used as a LIKE pattern, so wildcards it contains pass through. Single
        ' quotes are doubled so they stay inside the literal.
        If IsNt(C_Donor) = False Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT " & " id FROM " & " progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "      " & " (PR.id= " & " P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        Sql = Sql & vbCrLf & " GROUP BY "
        ' The empty branch is deliberate: when Id_Area is set, the area is a literal and must not
        ' be grouped.
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli "

        If IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        Sql = Sql & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        ' Groups whose movements cancel out to zero are dropped from the view.
        Sql = Sql & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        'ONG

        Sql = Sql & vbCrLf & " UNION ALL SELECT  TOP (100) PERCENT "
        ' The three SELECTs are joined by UNION ALL, so each must produce the same columns in the same
        ' order. A column added to one must be added to the other two at the same position.
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "

        ' Second SELECT: here the area comes from AreaBilOng, which is keyed by account rather
        ' than by project.
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro as IdMacroCee, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli, "
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", P.idsedecompetenza"

        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If IsNt(C_Donor) = False Then Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If IsNt(C_Stato) = False Then Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"

        Sql = Sql & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON " & " conti.IdConto = " & " P.IDConto "
        ' The nested join binds AreeBilanci to AreaBilOng first, then attaches the pair to P by
        ' account. An account mapped to several areas yields one group per area.
        Sql = Sql & vbCrLf & "        LEFT JOIN " & " AreaBilOng "
        Sql = Sql & vbCrLf & "        LEFT JOIN " & "AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Sql = Sql & vbCrLf & "           ON " & " P.IDConto" & " = " & "AreaBilOng.IdConto"
        Sql = Sql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Sql = Sql & vbCrLf & " WHERE "
        Sql = Sql & vbCrLf & " ( "
        ' Second SELECT rows are accounts with idmastro 1 or 4 that either belong to project
        ' 10000001 or are mapped to area 4 or 5. This is exactly the set the first SELECT
        ' excludes.
        Sql = Sql & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        Sql = Sql & vbCrLf & " ( P.idprogettorendiconto = 10000001) ) "
        Sql = Sql & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        Sql = Sql & vbCrLf & " (    SELECT " & " idconto FROM " & " AreaBilOng ABO "
        Sql = Sql & vbCrLf & "      WHERE"
        Sql = Sql & vbCrLf & "      ABO.idconto = " & " P.IdConto"
        Sql = Sql & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Sql = Sql & vbCrLf & "  ))  "
        Sql = Sql & vbCrLf & " ) and  "
        Sql = Sql & vbCrLf & " P.DataTransazione Between "
        Sql = Sql & StringaData(DataIni)
        Sql = Sql & vbCrLf & " And "
        Sql = Sql & StringaData(DataFin)

        ' Same state and site rules as the first SELECT; the three copies must be kept identical
        ' or the parts will filter differently.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then
            Sql = Sql & ESoloLocoRifatta(C_Sede)
        End If

        ' Same opening/closing rule as the first SELECT, matched on transaction number and site.
        If Check3 = 1 Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT " & " numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & " P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & " P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT " & " numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & " P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & " P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If

        If IsNt(C_Progetto) = False Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If

        ' Only the EXISTS test applies here, because AreaBilProgetti is not joined in this SELECT.
        If IsNt(Id_Area) = False Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & vbCrLf & " P.idprogettorendiconto=" & " AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT " & " id FROM " & " progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "      " & " (PR.id= " & " P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' The grouping must mirror this SELECT's own column list, with AreaBilOng supplying the
        ' area.
        Sql = Sql & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli "

        If IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        Sql = Sql & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        Sql = Sql & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        '------------------------------------------------------------------------------------------------

        Sql = Sql & vbCrLf & "  UNION ALL SELECT  TOP (100) PERCENT "
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "

        ' Third SELECT: accounts with idmastro 2, 3 or above 4, with the area taken from
        ' AreeBilanci through the account mapping.
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro as IdMacroCee, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli, "
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", P.idsedecompetenza"

        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If IsNt(C_Donor) = False Then Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If IsNt(C_Stato) = False Then Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"

        Sql = Sql & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON " & " conti.IdConto = " & " P.IDConto "
        ' These joins are INNER, so only accounts listed in AreaBilOng with an existing
        ' AreeBilanci row appear in this part.
        Sql = Sql & vbCrLf & "        INNER JOIN " & " AreaBilOng "
        Sql = Sql & vbCrLf & "        INNER JOIN " & "AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Sql = Sql & vbCrLf & "           ON " & " P.IDConto" & " = " & "AreaBilOng.IdConto"
        Sql = Sql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & " WHERE "
        Sql = Sql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Sql = Sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' Start of the range: if DataIni falls in an earlier year than F_DataEsercizio, the range
        ' starts at DataIni. Otherwise it starts at F_DataEsercizio, even when DataIni is later,
        ' so these accounts get a balance running from that date up to DataFin.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            Sql = Sql & StringaData(DataIni)
        Else
            Sql = Sql & StringaData(F_DataEsercizio)
        End If
        Sql = Sql & vbCrLf & " AND "
        Sql = Sql & StringaData(DataFin)
        Sql = Sql & vbCrLf & " )"

        ' Same state and site rules as the other two SELECTs.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then
            Sql = Sql & ESoloLocoRifatta(C_Sede)
        End If

        ' Same opening/closing rule as the other two SELECTs.
        If Check3 = 1 Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT " & " numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & " P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & " P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT " & " numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & " P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & " P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If

        If IsNt(C_Progetto) = False Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If

        ' As in the second SELECT, the area restriction is only an EXISTS on the project.
        If IsNt(Id_Area) = False Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & vbCrLf & " P.idprogettorendiconto=" & " AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If

        If IsNt(C_Donor) = False Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT " & " id FROM " & " progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "      " & " (PR.id= " & " P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' With no area chosen, grouping uses AreeBilanci.IdAreaBil to match the column selected
        ' above.
        Sql = Sql & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, gruppicoge.idmacro, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli "

        If IsNt(C_Progetto) = False Then Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Sql = Sql & vbCrLf & ", P.idsedecompetenza"

        Sql = Sql & vbCrLf & ", gruppicogericlcee.idgroup, gruppicogericlcee.conto"

        ' Same zero-balance cut as the first two parts.
        Sql = Sql & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' Closes the parenthesis opened by "Create view EstrazioneBilancioRpt as (".
        Sql = Sql & vbCrLf & " ) "
        On Error GoTo lbl_false
        ' If the CREATE fails, Resume Next hides the error, and since the old view was already
        ' dropped, no view remains.
        EseguiSqlComm(Sql)

        Exit Sub

lbl_false:
        ' Resume Next sends control back to the statement after the one that failed, so the method
        ' always reaches Exit Sub without raising.
        Resume Next

    End Sub

End Module
