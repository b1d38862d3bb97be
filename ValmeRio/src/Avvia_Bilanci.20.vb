' Builds and installs the database view EstrazioneBilancioProgetto, which sums account movements
' into per-project balance lines for a date range and currency. StampaBilancioSintesiProgetto
' drops the view and builds a CREATE VIEW statement from three SELECTs joined by UNION ALL. It
' runs the statement on cn and then calls CollegaTabelleLinked.RefreshLinks. The first two SELECTs
' read mastro 1 and 4 accounts, split by project id and by whether the account is mapped to
' balance area 4 or 5. The third reads mastri 2, 3 and above 4 from a start date chosen against
' F_DataEsercizio. Filters come from the arguments and from form state shared with the rest of the
' class: Id_Area, C_Coord, Escluso and the Check3 and Check7 check boxes.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

#Region "BILANCIO "
    ''' <summary>
    ''' The arguments are passed ByRef but never assigned here. The dates and IsoValuta are
    ''' required. C_Progetto, C_Sede, C_Donor and C_Stato each add a filter only when IsNothing.IsNt
    ''' returns False for them. C_Sede, C_Donor and C_Stato also add a constant output column.
    ''' </summary>
    Public Sub StampaBilancioSintesiProgetto(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef C_Donor As String, ByRef C_Stato As Double)

        ' These guards leave before anything is dropped, so an earlier EstrazioneBilancioProgetto
        ' stays unchanged when DataIni, DataFin or IsoValuta is missing.
        If IsNothing.IsNt(DataIni) = True Then
            Exit Sub
        End If

        If IsNothing.IsNt(DataFin) = True Then
            Exit Sub
        End If

        If IsNothing.IsNt(IsoValuta) = True Then
            Exit Sub
        End If

        ' Until the create, every error jumps to errore, whose Resume Next continues at the statement
        ' after the one that failed. A failing drop, as when the view does not exist yet, does not
        ' stop the create. A failing create raises its error to the caller, and the links are not
        ' refreshed.
        On Error GoTo errore


        ' CREATE VIEW cannot replace an existing view of the same name, so the old definition is
        ' removed first.
        Dim appoggioddd As String = "drop view EstrazioneBilancioProgetto "
        EseguiSqlComm(appoggioddd)

        ' The whole statement is accumulated in appoggioddd. The parenthesis opened here is closed
        ' only after the third SELECT.
        appoggioddd = "Create view EstrazioneBilancioProgetto as ("
        appoggioddd = appoggioddd & vbCrLf & " SELECT "
        ' Single quotes are doubled so the currency code stays one SQL string literal. IsoValuta,
        ' Inizio and Fine carry the same constants on every row.
        appoggioddd = appoggioddd & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' DataIni becomes text through VB's default Date-to-String conversion, which follows the
        ' current culture. The WHERE clauses format dates with StringaData instead.
        appoggioddd = appoggioddd & vbCrLf & "'" & DataIni & "' as Inizio , "
        appoggioddd = appoggioddd & vbCrLf & "'" & DataFin & "' as Fine , "

        ' With Id_Area set, IdAreaBil is a numeric constant and is left out of GROUP BY. Otherwise
        ' it comes from AreaBilProgetti and must be grouped. Each of the three SELECTs repeats
        ' this choice with its own source table.
        If IsNothing.IsNt(Id_Area) = False Then
            appoggioddd = appoggioddd & Id_Area & " as IdAreaBil, "
        Else
            appoggioddd = appoggioddd & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If

        ' Ordine, IDMacro and Natura from OrdineBilancio, together with the reclassified account
        ' and the project, form the key each Saldo is summed over.
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Ordine, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.IDMacro, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Natura, "
        appoggioddd = appoggioddd & vbCrLf & " GruppiCogeRiclCee.Conto, GruppiCogeRiclCee.idCodice, "
        ' Saldo nets euro deposits against withdrawals per group and casts the result to two
        ' decimals. For example, rows with 150 deposited and then 40 and 25 withdrawn give 85.00.
        appoggioddd = appoggioddd & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        ' P is the accounting table named by VariabiliComuni.NomeContabilità. Each SELECT must
        ' alias it P, because every filter below refers to P.
        appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto"

        ' C_Sede wins over C_Coord for the idSedeCompetenza column, and with neither set the
        ' column is absent. The optional columns are appended in the same order in all three
        ' SELECTs, because UNION ALL needs matching column counts and positions.
        If IsNothing.IsNt(C_Sede) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                appoggioddd = appoggioddd & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            ' Donor is echoed as a constant column and escaped the same way as IsoValuta.
            appoggioddd = appoggioddd & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        ' IdStato is the last optional column and follows the same presence rule in every SELECT.
        If IsNothing.IsNt(C_Stato) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' The text from F_AreaBilProg sits between the select list and the LEFT JOIN below. It
        ' therefore has to supply the FROM clause for the tables this SELECT names, gruppicoge and
        ' P among them.
        appoggioddd = appoggioddd & vbCrLf & F_AreaBilProg()

        ' The LEFT join keeps movements whose group has no reclassification row, and their Conto
        ' and idCodice come out null.
        appoggioddd = appoggioddd & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        appoggioddd = appoggioddd & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        appoggioddd = appoggioddd & vbCrLf & " WHERE "
        ' Only mastro 1 and 4 accounts enter the first two SELECTs. The third takes mastri 2, 3
        ' and above 4, so no mastro is read by both parts.
        appoggioddd = appoggioddd & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' Only projects above 10000001 pass here, and the NOT EXISTS drops accounts mapped to area
        ' 4 or 5. Those rows, and project 10000001, are taken by the second SELECT, so each
        ' qualifying row is summed once. For example, a project 10000005 movement on an area 5
        ' account is skipped here and counted there. A lower project id on an unmapped account
        ' appears in neither.
        appoggioddd = appoggioddd & vbCrLf & "(P.idprogettorendiconto > 10000001) and "
        appoggioddd = appoggioddd & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        appoggioddd = appoggioddd & vbCrLf & " And " & StringaData(DataFin)
        appoggioddd = appoggioddd & vbCrLf & " and not ( EXISTS"
        appoggioddd = appoggioddd & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        appoggioddd = appoggioddd & vbCrLf & "  WHERE"
        appoggioddd = appoggioddd & vbCrLf & " ABO.idconto = P.IdConto"
        appoggioddd = appoggioddd & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        appoggioddd = appoggioddd & vbCrLf & " ))  "
        ' C_Progetto narrows the sum to one project. When it is unset, every project that meets
        ' the other conditions gets its own groups.
        If IsNothing.IsNt(C_Progetto) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            appoggioddd = appoggioddd & vbCrLf & "   )"
        End If

        ' With Check7 checked, the filter is on the administrative seat idsedeamm. Otherwise it is
        ' on the competence seat idsedecompetenza, and both Escluso branches append that same
        ' clause.
        If IsNothing.IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                appoggioddd = appoggioddd & vbCrLf & " and  ("
                appoggioddd = appoggioddd & vbCrLf & " P.idsedeamm= " & C_Sede
                appoggioddd = appoggioddd & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    appoggioddd = appoggioddd & vbCrLf & " and ("
                    appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    appoggioddd = appoggioddd & vbCrLf & "   )"
                Else
                    appoggioddd = appoggioddd & vbCrLf & " and ("
                    appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    appoggioddd = appoggioddd & vbCrLf & "   )"
                End If
            End If
        Else
            ' With only C_Coord set, a row qualifies when its competence seat, its administrative
            ' seat or AreeGeografiche.IdSedePrincipale equals C_Coord. The clause names
            ' AreeGeografiche, so the FROM text must join that table whenever C_Coord is set.
            If IsNothing.IsNt(C_Coord) = False Then
                appoggioddd = appoggioddd & vbCrLf & " and ("
                appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & "  Or "
                appoggioddd = appoggioddd & vbCrLf & " P.idsedeamm= " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & "   )"
            End If
        End If
        ' The EXISTS keeps projects linked to area Id_Area in AreaBilProgetti. The condition after
        ' it also filters the AreaBilProgetti rows joined in the FROM, and the other two SELECTs
        ' have no such condition.
        If IsNothing.IsNt(Id_Area) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            appoggioddd = appoggioddd & vbCrLf & " where IdAreaBil =" & Id_Area
            appoggioddd = appoggioddd & vbCrLf & " and  "
            appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            appoggioddd = appoggioddd & vbCrLf & "  ) "
            appoggioddd = appoggioddd & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' A row passes when either its competence seat or its administrative seat belongs to state
        ' C_Stato in elencosedi.
        If IsNothing.IsNt(C_Stato) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            appoggioddd = appoggioddd & vbCrLf & "    WHERE"
            appoggioddd = appoggioddd & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            appoggioddd = appoggioddd & vbCrLf & "          or es.idsede = P.idsedeamm)"
            appoggioddd = appoggioddd & vbCrLf & "       and ("
            appoggioddd = appoggioddd & vbCrLf & "        ES.idstato = " & C_Stato
            appoggioddd = appoggioddd & vbCrLf & "   )))  "
        End If

        ' LIKE is used, so a % or _ in C_Donor acts as a wildcard. Without them the funder name
        ' must match as a whole under the database collation.
        If IsNothing.IsNt(C_Donor) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            appoggioddd = appoggioddd & vbCrLf & "    WHERE"
            appoggioddd = appoggioddd & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            appoggioddd = appoggioddd & vbCrLf & "       and ("
            appoggioddd = appoggioddd & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            appoggioddd = appoggioddd & vbCrLf & "   )))  "
        End If

        ' With Check3 checked, only transactions that include a line on the opening account
        ' Id_contoApertura are kept, matched by transaction number and seat, and every line of
        ' such a transaction counts. Unchecked, every line of any transaction that touches either
        ' closing account is dropped, while opening entries stay in.
        If Check3.CheckState = CheckState.Checked Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & " (SELECT  numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            appoggioddd = appoggioddd & vbCrLf & "  WHERE"
            appoggioddd = appoggioddd & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            appoggioddd = appoggioddd & vbCrLf & " and B.idsede = P.idsede"
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoApertura()
            appoggioddd = appoggioddd & vbCrLf & " )))  "
        Else
            appoggioddd = appoggioddd & vbCrLf & " and (NOT EXISTS"
            appoggioddd = appoggioddd & vbCrLf & " (SELECT  numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            appoggioddd = appoggioddd & vbCrLf & "  WHERE"
            appoggioddd = appoggioddd & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            appoggioddd = appoggioddd & vbCrLf & " and B.idsede = P.idsede"
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            appoggioddd = appoggioddd & vbCrLf & " or"
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            appoggioddd = appoggioddd & vbCrLf & " )))  "
        End If


        ' GROUP BY must list every non-constant column of the select list, and the literal columns
        ' need no grouping. When Id_Area is set the area is a literal, so nothing is added for it.
        appoggioddd = appoggioddd & vbCrLf & " GROUP BY "
        If IsNothing.IsNt(Id_Area) = False Then
        Else
            appoggioddd = appoggioddd & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Ordine, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.IDMacro, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Natura, "
        appoggioddd = appoggioddd & vbCrLf & " GruppiCogeRiclCee.Conto, GruppiCogeRiclCee.idCodice, "
        appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto"

        ' UNION ALL keeps every row, even rows that are identical in every column, Saldo
        ' included.
        appoggioddd = appoggioddd & vbCrLf & " UNION ALL SELECT "
        ' The second SELECT keeps the first one's column order so that UNION ALL lines them up.
        ' Its area comes from AreaBilOng, which maps accounts to areas.
        appoggioddd = appoggioddd & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        appoggioddd = appoggioddd & vbCrLf & "'" & DataIni & "' as Inizio , "
        appoggioddd = appoggioddd & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNothing.IsNt(Id_Area) = False Then
            appoggioddd = appoggioddd & Id_Area & " as IdAreaBil, "
        Else
            ' Without Id_Area, the area is the one the moved account is mapped to, not the
            ' project's area used in the first SELECT.
            appoggioddd = appoggioddd & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Ordine, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.IDMacro, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Natura, "
        appoggioddd = appoggioddd & vbCrLf & " GruppiCogeRiclCee.Conto, GruppiCogeRiclCee.idCodice, "
        appoggioddd = appoggioddd & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto"
        If IsNothing.IsNt(C_Sede) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                appoggioddd = appoggioddd & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNothing.IsNt(C_Stato) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", " & C_Stato & " as IdStato"
        End If


        ' F_AreaBilONG supplies this SELECT's FROM text. It must include AreaBilOng for the area
        ' column and the GROUP BY.
        appoggioddd = appoggioddd & vbCrLf & F_AreaBilONG()

        appoggioddd = appoggioddd & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        appoggioddd = appoggioddd & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        appoggioddd = appoggioddd & vbCrLf & " WHERE "
        appoggioddd = appoggioddd & vbCrLf & " ( "

        ' A mastro 1 or 4 row on an account mapped to area 4 or 5 qualifies whatever its project
        ' id. Other mastro 1 or 4 rows qualify only on the 10000001 project.
        appoggioddd = appoggioddd & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "

        appoggioddd = appoggioddd & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "


        appoggioddd = appoggioddd & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        appoggioddd = appoggioddd & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        appoggioddd = appoggioddd & vbCrLf & "      WHERE"
        appoggioddd = appoggioddd & vbCrLf & "      ABO.idconto = P.IdConto"
        appoggioddd = appoggioddd & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        appoggioddd = appoggioddd & vbCrLf & "  ))  "

        ' The OR group is closed before the date test, so the period applies to both alternatives.
        appoggioddd = appoggioddd & vbCrLf & " ) and  "
        ' Both mastro 1 and 4 SELECTs use exactly DataIni to DataFin, unlike the third.
        appoggioddd = appoggioddd & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        appoggioddd = appoggioddd & vbCrLf & " And " & StringaData(DataFin)
        If IsNothing.IsNt(C_Progetto) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            appoggioddd = appoggioddd & vbCrLf & "   )"
        End If

        ' The seat, coordination, area, state and donor filters repeat the first SELECT's text. A
        ' change to one copy needs the same change in the other two.
        If IsNothing.IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                appoggioddd = appoggioddd & vbCrLf & " and  ("
                appoggioddd = appoggioddd & vbCrLf & " P.idsedeamm= " & C_Sede
                appoggioddd = appoggioddd & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    appoggioddd = appoggioddd & vbCrLf & " and ("
                    appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    appoggioddd = appoggioddd & vbCrLf & "   )"
                Else
                    appoggioddd = appoggioddd & vbCrLf & " and ("
                    appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    appoggioddd = appoggioddd & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                appoggioddd = appoggioddd & vbCrLf & " and ("
                appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & "  Or "
                appoggioddd = appoggioddd & vbCrLf & " P.idsedeamm= " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & "   )"
            End If
        End If
        ' No filter on a joined area table follows the EXISTS here.
        If IsNothing.IsNt(Id_Area) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            appoggioddd = appoggioddd & vbCrLf & " where IdAreaBil =" & Id_Area
            appoggioddd = appoggioddd & vbCrLf & " and  "
            appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            appoggioddd = appoggioddd & vbCrLf & "  ) "
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            appoggioddd = appoggioddd & vbCrLf & "    WHERE"
            appoggioddd = appoggioddd & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            appoggioddd = appoggioddd & vbCrLf & "          or es.idsede = P.idsedeamm)"
            appoggioddd = appoggioddd & vbCrLf & "       and ("
            appoggioddd = appoggioddd & vbCrLf & "        ES.idstato = " & C_Stato
            appoggioddd = appoggioddd & vbCrLf & "   )))  "
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            appoggioddd = appoggioddd & vbCrLf & "    WHERE"
            appoggioddd = appoggioddd & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            appoggioddd = appoggioddd & vbCrLf & "       and ("
            appoggioddd = appoggioddd & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            appoggioddd = appoggioddd & vbCrLf & "   )))  "
        End If

        ' The opening and closing rule matches the first SELECT's, so all three parts agree on
        ' which transactions count.
        If Check3.CheckState = CheckState.Checked Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & " (SELECT  numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            appoggioddd = appoggioddd & vbCrLf & "  WHERE"
            appoggioddd = appoggioddd & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            appoggioddd = appoggioddd & vbCrLf & " and B.idsede = P.idsede"
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoApertura()
            appoggioddd = appoggioddd & vbCrLf & " )))  "
        Else
            appoggioddd = appoggioddd & vbCrLf & " and (NOT EXISTS"
            appoggioddd = appoggioddd & vbCrLf & " (SELECT  numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            appoggioddd = appoggioddd & vbCrLf & "  WHERE"
            appoggioddd = appoggioddd & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            appoggioddd = appoggioddd & vbCrLf & " and B.idsede = P.idsede"
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            appoggioddd = appoggioddd & vbCrLf & " or"
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            appoggioddd = appoggioddd & vbCrLf & " )))  "
        End If

        appoggioddd = appoggioddd & vbCrLf & " GROUP BY "
        If IsNothing.IsNt(Id_Area) = False Then
        Else
            ' AreaBilOng.IdAreaBil is grouped only when it is selected.
            appoggioddd = appoggioddd & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Ordine, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.IDMacro, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Natura, "
        appoggioddd = appoggioddd & vbCrLf & " GruppiCogeRiclCee.Conto, GruppiCogeRiclCee.idCodice, "
        appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto"

        ' The third SELECT reads accounts of mastri 2, 3 and above 4, takes its area from
        ' AreeBilanci and writes its FROM clause inline.
        appoggioddd = appoggioddd & vbCrLf & " UNION ALL SELECT "
        appoggioddd = appoggioddd & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        appoggioddd = appoggioddd & vbCrLf & "'" & DataIni & "' as Inizio , "
        appoggioddd = appoggioddd & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNothing.IsNt(Id_Area) = False Then
            appoggioddd = appoggioddd & Id_Area & " as IdAreaBil, "
        Else
            ' Because of the left joins below, AreeBilanci.IdAreaBil is null for accounts that
            ' have no AreaBilOng row. Those rows are grouped under a null area.
            appoggioddd = appoggioddd & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Ordine, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.IDMacro, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Natura, "
        appoggioddd = appoggioddd & vbCrLf & " GruppiCogeRiclCee.Conto, GruppiCogeRiclCee.idCodice, "
        appoggioddd = appoggioddd & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto"
        If IsNothing.IsNt(C_Sede) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                appoggioddd = appoggioddd & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNothing.IsNt(C_Stato) = False Then
            appoggioddd = appoggioddd & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        appoggioddd = appoggioddd & vbCrLf & " FROM "
        ' Through the nested ON clauses, conti is joined to the OrdineBilancio–gruppicoge pair,
        ' and P is then joined on the account.
        appoggioddd = appoggioddd & vbCrLf & "        conti INNER JOIN"
        appoggioddd = appoggioddd & vbCrLf & "        OrdineBilancio INNER JOIN"
        appoggioddd = appoggioddd & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        appoggioddd = appoggioddd & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        appoggioddd = appoggioddd & vbCrLf & "        INNER JOIN " & VariabiliComuni.NomeContabilità & " P ON conti.IdConto = P.IDConto "
        ' The nested LEFT JOIN first pairs AreaBilOng with AreeBilanci and then attaches the pair
        ' to P by account. Movements on unmapped accounts are therefore kept.
        appoggioddd = appoggioddd & vbCrLf & "        LEFT JOIN  AreaBilOng "
        appoggioddd = appoggioddd & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        appoggioddd = appoggioddd & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"

        ' This join is INNER, unlike the LEFT join in the first two SELECTs. Movements whose group
        ' has no GruppiCogeRiclCee row are dropped from this part.
        appoggioddd = appoggioddd & vbCrLf & "        Inner Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        appoggioddd = appoggioddd & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"


        ' AreeGeografiche is joined on the administrative seat only when C_Coord is set, because
        ' only the C_Coord filter reads it. As an inner join, it drops rows whose administrative
        ' seat has no AreeGeografiche row.
        If IsNothing.IsNt(C_Coord) = False Then
            appoggioddd = appoggioddd & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        appoggioddd = appoggioddd & vbCrLf & " WHERE "
        appoggioddd = appoggioddd & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        appoggioddd = appoggioddd & vbCrLf & " (P.DataTransazione BETWEEN "
        ' The start is DataIni only when its year is earlier than the year of F_DataEsercizio().
        ' Otherwise it is the date that F_DataEsercizio returns. With DataIni and that date both
        ' in year Y, the range starts at that date, so these balances run from it up to DataFin
        ' rather than covering only the requested period.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            appoggioddd = appoggioddd & StringaData(DataIni)
        Else
            appoggioddd = appoggioddd & StringaData(F_DataEsercizio())
        End If
        ' The end stays DataFin in every case, as in the other two SELECTs.
        appoggioddd = appoggioddd & vbCrLf & " AND " & StringaData(DataFin)
        appoggioddd = appoggioddd & vbCrLf & " )"


        If IsNothing.IsNt(C_Progetto) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            appoggioddd = appoggioddd & vbCrLf & "   )"
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                appoggioddd = appoggioddd & vbCrLf & " and  ("
                appoggioddd = appoggioddd & vbCrLf & " P.idsedeamm= " & C_Sede
                appoggioddd = appoggioddd & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    appoggioddd = appoggioddd & vbCrLf & " and ("
                    appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    appoggioddd = appoggioddd & vbCrLf & "   )"
                Else
                    appoggioddd = appoggioddd & vbCrLf & " and ("
                    appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    appoggioddd = appoggioddd & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                appoggioddd = appoggioddd & vbCrLf & " and ("
                appoggioddd = appoggioddd & vbCrLf & " P.idsedecompetenza= " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & "  Or "
                appoggioddd = appoggioddd & vbCrLf & " P.idsedeamm= " & C_Coord
                appoggioddd = appoggioddd & vbCrLf & "   )"
            End If
        End If

        If IsNothing.IsNt(Id_Area) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            appoggioddd = appoggioddd & vbCrLf & " where IdAreaBil =" & Id_Area
            appoggioddd = appoggioddd & vbCrLf & " and  "
            appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            appoggioddd = appoggioddd & vbCrLf & "  ) "
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            appoggioddd = appoggioddd & vbCrLf & "    WHERE"
            appoggioddd = appoggioddd & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            appoggioddd = appoggioddd & vbCrLf & "          or es.idsede = P.idsedeamm)"
            appoggioddd = appoggioddd & vbCrLf & "       and ("
            appoggioddd = appoggioddd & vbCrLf & "        ES.idstato = " & C_Stato
            appoggioddd = appoggioddd & vbCrLf & "   )))  "
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            appoggioddd = appoggioddd & vbCrLf & "    WHERE"
            appoggioddd = appoggioddd & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            appoggioddd = appoggioddd & vbCrLf & "       and ("
            appoggioddd = appoggioddd & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            appoggioddd = appoggioddd & vbCrLf & "   )))  "
        End If

        ' The same opening and closing rule as above applies to these accounts.
        If Check3.CheckState = CheckState.Checked Then
            appoggioddd = appoggioddd & vbCrLf & " and ( EXISTS"
            appoggioddd = appoggioddd & vbCrLf & " (SELECT  numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            appoggioddd = appoggioddd & vbCrLf & "  WHERE"
            appoggioddd = appoggioddd & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            appoggioddd = appoggioddd & vbCrLf & " and B.idsede = P.idsede"
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoApertura()
            appoggioddd = appoggioddd & vbCrLf & " )))  "
        Else
            appoggioddd = appoggioddd & vbCrLf & " and (NOT EXISTS"
            appoggioddd = appoggioddd & vbCrLf & " (SELECT  numerotransazione FROM  " & VariabiliComuni.NomeContabilità & " AS B "
            appoggioddd = appoggioddd & vbCrLf & "  WHERE"
            appoggioddd = appoggioddd & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            appoggioddd = appoggioddd & vbCrLf & " and B.idsede = P.idsede"
            appoggioddd = appoggioddd & vbCrLf & " and ("
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            appoggioddd = appoggioddd & vbCrLf & " or"
            appoggioddd = appoggioddd & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            appoggioddd = appoggioddd & vbCrLf & " )))  "
        End If

        appoggioddd = appoggioddd & vbCrLf & " GROUP BY "
        If IsNothing.IsNt(Id_Area) = False Then
        Else
            ' AreeBilanci.IdAreaBil is grouped only when it is selected.
            appoggioddd = appoggioddd & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Ordine, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.IDMacro, "
        appoggioddd = appoggioddd & vbCrLf & " OrdineBilancio.Natura, "
        appoggioddd = appoggioddd & vbCrLf & " GruppiCogeRiclCee.Conto, GruppiCogeRiclCee.idCodice, "
        appoggioddd = appoggioddd & vbCrLf & " P.idprogettorendiconto"


        ' This closes the parenthesis opened right after CREATE VIEW.
        appoggioddd = appoggioddd & vbCrLf & " )"

        On Error GoTo 0

        ' The full statement runs here. If it fails, the old view is already gone and no new one
        ' exists.
        cn.Execute(appoggioddd)
        ' Runs after the create so that linked tables pick up the view's current columns. It does
        ' not run when the create failed.
        Call CollegaTabelleLinked.RefreshLinks()

        ' This keeps normal flow out of the handler label, where Resume Next with no active error
        ' would itself raise an error.
        Exit Sub
errore:
        Resume Next
    End Sub

#End Region


End Class
