' Builds the database view EstrazioneBilancioProgetto, which holds balances per account group,
' project and office for a date range. The inputs are the method's parameters, the Check3 and
' Check7 boxes, and the shared values C_Sede, C_Coord, C_Stato, C_Donor, Id_Area and Escluso. The
' code drops the view, then assembles one CREATE VIEW statement from three SELECTs joined by UNION
' ALL and runs it through cn. Each part emits the same columns and sums deposits minus
' withdrawals. The parts differ in their FROM text, in which mastro and project rows they accept,
' and in where the third part's date range starts. The steps must run in order: drop first, then
' create, and RefreshLinks runs only after the create has succeeded.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

#Region "Classe"
#End Region


    ''' <summary>
    ''' Returns nothing. Its result is the rebuilt view, followed by a call to RefreshLinks.
    ''' DataIni, DataFin and IsoValuta are written into each row as text columns. C_Progetto, when
    ''' set, limits all three parts to one project. Although every parameter is ByRef, none of them
    ''' is reassigned here.
    ''' </summary>
    Sub StampaBilancioDettSede(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String)
        ' These guards run before the drop. If a date or the currency is unset, the existing view
        ' is left exactly as it was.
        If IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNt(DataFin) Then
            Exit Sub
        End If

        If IsNt(IsoValuta) Then
            Exit Sub
        End If

        ' Any failing statement jumps to errGrandeLibro, and Resume Next continues with the
        ' following statement. If the drop fails because the view does not exist yet, the create
        ' still runs. If the create fails, a message is shown and RefreshLinks is not run.
        On Error GoTo errGrandeLibro
        Dim StringaSql As String

        ' The drop runs through EseguiSqlComm, while the create below runs through cn.Execute. A
        ' failed drop, for example when the view does not exist yet, is skipped by the
        ' errGrandeLibro handler.
        StringaSql = "drop view EstrazioneBilancioProgetto "
        EseguiSqlComm(StringaSql)

        ' This opening parenthesis wraps all three SELECTs and is closed only by the final " ) "
        ' appended just before execution.
        StringaSql = "Create view EstrazioneBilancioProgetto as ("
        StringaSql = StringaSql & vbCrLf & " SELECT "
        ' The currency code is only a label column, and no conversion is applied. Saldo is always
        ' computed from the eurodepositi and EuroPrelievi columns. Doubling single quotes keeps a
        ' value such as A'B inside one literal, as A''B.
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine take the Date's default string form, which follows the current culture.
        ' The WHERE filters below use StringaData instead, so the text in these columns and the
        ' filter values can differ in format.
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "

        ' When Id_Area is set, the area column becomes a constant, so the GROUP BY further down
        ' leaves it out. Otherwise the area comes from AreaBilProgetti and must be grouped.
        If Not IsNt(VariabiliComuni.Id_Area) Then
            StringaSql = StringaSql & Id_Area & " as IdAreaBil, "
        Else
            StringaSql = StringaSql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli AS Dettagli, "
        ' Saldo is the group's total of deposits minus withdrawals, cast to two decimals. For
        ' example, a 150.00 deposit and a 40.25 withdrawal in the same group give 109.75.
        StringaSql = StringaSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto,"
        StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza,"
        StringaSql = StringaSql & vbCrLf & " P.idsedeamm"

        ' Donor and IdStato are added under the same conditions in all three parts. This keeps the
        ' column count equal across the UNION ALL. Both are constants, so neither appears in GROUP
        ' BY.
        If Not IsNt(C_Donor) Then StringaSql = StringaSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"

        If Not IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' F_AreaBilProg supplies the FROM clause. The conditions below refer to P, conti,
        ' gruppicoge, OrdineBilancio, AreeGeografiche and AreaBilProgetti, so the returned text
        ' has to define those names.
        StringaSql = StringaSql & vbCrLf & F_AreaBilProg()
        ' A LEFT join keeps groups that have no matching reclassification row; for those, Conto is
        ' null.
        StringaSql = StringaSql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " WHERE "
        ' The first part takes only mastro 1 or 4 rows whose project is above 10000001. Project
        ' 10000001 itself, and accounts in area 4 or 5, are left out here because the second part
        ' takes them. This keeps the two parts from counting the same row twice.
        StringaSql = StringaSql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        StringaSql = StringaSql & vbCrLf & "(P.idprogettorendiconto > 10000001) and "
        StringaSql = StringaSql & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        StringaSql = StringaSql & vbCrLf & "And " & StringaData(DataFin)

        ' NOT EXISTS drops any posting whose account appears in AreaBilOng with area 4 or 5. For
        ' example, a mastro 1 row for project 10000005 on such an account is counted only by the
        ' second part.
        StringaSql = StringaSql & vbCrLf & " and not ( EXISTS"
        StringaSql = StringaSql & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        StringaSql = StringaSql & vbCrLf & "  WHERE"
        StringaSql = StringaSql & vbCrLf & " ABO.idconto = P.IdConto"
        StringaSql = StringaSql & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        StringaSql = StringaSql & vbCrLf & " ))  "

        ' When Check3 is checked, only transactions that contain a line on the opening account are
        ' kept. When it is unchecked, transactions that contain a line on either closing account
        ' are removed. The two branches are therefore not opposites. A line matches only when both
        ' NumeroTransazione and idsede agree with P.
        If Check3.CheckState = CheckState.Checked Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " )))  "
        Else
            StringaSql = StringaSql & vbCrLf & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " or"
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " )))  "
        End If

        ' This adds the C_Progetto parameter as a plain number comparison. The same block is
        ' repeated in the other two parts, so the project filter applies to the whole view.
        If Not IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "   )"
        End If

        ' C_Sede takes precedence over C_Coord, and C_Coord is checked only when C_Sede is unset.
        ' With Check7 checked, rows are matched on the administrative office; otherwise they are
        ' matched on the competence office.
        If Not IsNt(C_Sede) Then

            If Check7.CheckState = CheckState.Checked Then
                StringaSql = StringaSql & vbCrLf & " and  ("
                StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                StringaSql = StringaSql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                Else
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                End If
            End If

        Else
            ' A coordination office matches a row when it is the competence office, the
            ' administrative office, or the main office of the row's geographic area. It is enough
            ' that any one of the three matches.
            If Not IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & " and ("
                StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                StringaSql = StringaSql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StringaSql = StringaSql & vbCrLf & "  Or "
                StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "   )"
            End If

        End If
        ' The EXISTS keeps only projects linked to the chosen area. In this first part, the
        ' following line also narrows the joined AreaBilProgetti rows to that same area. The
        ' second and third parts apply only the EXISTS.
        If Not IsNt(VariabiliComuni.Id_Area) Then
            StringaSql = StringaSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " and  "
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & "  ) "
            StringaSql = StringaSql & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' A row passes when either its competence office or its administrative office belongs to
        ' the chosen state in elencosedi.
        If Not IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            StringaSql = StringaSql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        ES.idstato = " & C_Stato
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If

        ' The donor name is compared with LIKE. Any % or _ in C_Donor therefore acts as a
        ' wildcard, while quote doubling only keeps the text a single literal.
        If Not IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If

        ' The grouping lists every non-aggregated, non-constant column of the SELECT, and in the
        ' same order. When Id_Area is set, the empty Then branch leaves out the area column
        ' because it is a literal.
        StringaSql = StringaSql & vbCrLf & " GROUP BY "
        If Not IsNt(VariabiliComuni.Id_Area) Then
        Else
            StringaSql = StringaSql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli, "

        StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto,"
        StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza,"
        StringaSql = StringaSql & vbCrLf & " P.idsedeamm"


        ' UNION ALL keeps rows that are identical in every column across the three parts.
        StringaSql = StringaSql & vbCrLf & " UNION ALL SELECT "
        ' The leading literals and column order repeat those of the first part, so each UNION ALL
        ' position holds the same kind of value.
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "

        If Not IsNt(VariabiliComuni.Id_Area) Then
            StringaSql = StringaSql & Id_Area & " as IdAreaBil, "
        Else
            ' When no Id_Area is given, the area comes from AreaBilOng, which the FROM text of
            ' F_AreaBilONG has to provide.
            StringaSql = StringaSql & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If


        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli AS Dettagli, "
        StringaSql = StringaSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "

        StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto,"
        StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza,"
        StringaSql = StringaSql & vbCrLf & " P.idsedeamm"

        If Not IsNt(C_Donor) Then StringaSql = StringaSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"

        If Not IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' The second part reads through a different FROM clause. The WHERE and GROUP BY that
        ' follow refer to AreaBilOng, P, conti and AreeGeografiche, so that text has to define
        ' them.
        StringaSql = StringaSql & vbCrLf & F_AreaBilONG()
        StringaSql = StringaSql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " WHERE "
        StringaSql = StringaSql & vbCrLf & " ( "
        ' This part takes rows for project 10000001 on mastro 1 or 4, or any mastro 1 or 4 row
        ' whose account is in area 4 or 5. The second condition ignores the project.
        StringaSql = StringaSql & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        StringaSql = StringaSql & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
        StringaSql = StringaSql & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        StringaSql = StringaSql & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        StringaSql = StringaSql & vbCrLf & "      WHERE"
        StringaSql = StringaSql & vbCrLf & "      ABO.idconto = P.IdConto"
        StringaSql = StringaSql & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        StringaSql = StringaSql & vbCrLf & "  ))  "
        StringaSql = StringaSql & vbCrLf & " ) and  "
        ' This uses the same requested date range as the first part, unlike the third part, which
        ' can start earlier or later.
        StringaSql = StringaSql & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        StringaSql = StringaSql & vbCrLf & "And " & StringaData(DataFin)


        ' The opening and closing transaction filter is repeated here so all three parts treat
        ' opening and closing entries the same way.
        If Check3.CheckState = CheckState.Checked Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " )))  "
        Else
            StringaSql = StringaSql & vbCrLf & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " or"
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "   )"
        End If

        If Not IsNt(C_Sede) Then

            If Check7.CheckState = CheckState.Checked Then
                StringaSql = StringaSql & vbCrLf & " and  ("
                StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                StringaSql = StringaSql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                Else
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                End If
            End If

        Else
            If Not IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & " and ("
                StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                StringaSql = StringaSql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StringaSql = StringaSql & vbCrLf & "  Or "
                StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "   )"
            End If

        End If
        ' Only the EXISTS check on AreaBilProgetti is applied here. No condition is placed on a
        ' joined AreaBilProgetti table.
        If Not IsNt(VariabiliComuni.Id_Area) Then
            StringaSql = StringaSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " and  "
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & "  ) "
        End If

        If Not IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            StringaSql = StringaSql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        ES.idstato = " & C_Stato
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If

        If Not IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If

        ' The area column comes from AreaBilOng here, so it is grouped under that table when no
        ' Id_Area constant is used.
        StringaSql = StringaSql & vbCrLf & " GROUP BY "
        If Not IsNt(VariabiliComuni.Id_Area) Then
        Else
            StringaSql = StringaSql & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli, "

        StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto,"
        StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza,"
        StringaSql = StringaSql & vbCrLf & " P.idsedeamm"

        StringaSql = StringaSql & vbCrLf & " UNION ALL SELECT "
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "

        If Not IsNt(VariabiliComuni.Id_Area) Then
            StringaSql = StringaSql & Id_Area & " as IdAreaBil, "
        Else
            ' In the third part, the area column comes from AreeBilanci, which the FROM text of
            ' F_AreaBilPatr has to provide.
            StringaSql = StringaSql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli AS Dettagli, "
        StringaSql = StringaSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "

        StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto,"
        StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza,"
        StringaSql = StringaSql & vbCrLf & " P.idsedeamm"

        If Not IsNt(C_Donor) Then StringaSql = StringaSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"

        If Not IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        StringaSql = StringaSql & vbCrLf & F_AreaBilPatr()
        StringaSql = StringaSql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " WHERE "
        ' This part takes mastro 2 and 3, and anything above 4. It excludes mastro 1 and 4, which
        ' belong to the first two parts, and any mastro below 2.
        StringaSql = StringaSql & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        StringaSql = StringaSql & vbCrLf & " (P.DataTransazione BETWEEN "

        ' Only the years are compared. If DataIni falls in an earlier year than F_DataEsercizio,
        ' the range starts at DataIni. Otherwise it starts at F_DataEsercizio, even when DataIni
        ' is earlier within that same year, or later than it.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            StringaSql = StringaSql & StringaData(DataIni)
        Else
            StringaSql = StringaSql & StringaData(F_DataEsercizio)
        End If

        ' The end of the range is always DataFin, whichever start was chosen above.
        StringaSql = StringaSql & vbCrLf & " AND " & StringaData(DataFin)
        StringaSql = StringaSql & vbCrLf & " )"

        If Check3.CheckState = CheckState.Checked Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " )))  "
        Else
            StringaSql = StringaSql & vbCrLf & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " or"
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "   )"
        End If

        If Not IsNt(C_Sede) Then

            If Check7.CheckState = CheckState.Checked Then
                StringaSql = StringaSql & vbCrLf & " and  ("
                StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                StringaSql = StringaSql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                Else
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                End If
            End If

        Else
            If Not IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & " and ("
                StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                StringaSql = StringaSql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StringaSql = StringaSql & vbCrLf & "  Or "
                StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "   )"
            End If

        End If
        If Not IsNt(VariabiliComuni.Id_Area) Then
            StringaSql = StringaSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " and  "
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & "  ) "
        End If

        If Not IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            StringaSql = StringaSql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        ES.idstato = " & C_Stato
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If

        If Not IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If

        ' The GROUP BY mirrors the SELECT list of this part, with the area column taken from
        ' AreeBilanci when it is not a constant.
        StringaSql = StringaSql & vbCrLf & " GROUP BY "
        If Not IsNt(VariabiliComuni.Id_Area) Then
        Else
            StringaSql = StringaSql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli, "

        StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto,"
        StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza,"
        StringaSql = StringaSql & vbCrLf & " P.idsedeamm"
        ' This closes the parenthesis opened after "as (" and completes the CREATE VIEW text.
        StringaSql = StringaSql & vbCrLf & " ) "
        ' From this point a failure goes to errCreaVista and no longer to the Resume Next handler.
        ' Without this switch, a failed create would be skipped silently and RefreshLinks would
        ' still run.
        On Error GoTo errCreaVista
        ' The whole three-part view is created by this single statement, so no part of it exists
        ' unless all of it is accepted.
        cn.Execute(StringaSql)
        ' RefreshLinks runs only when the create did not raise an error.
        RefreshLinks()
        Exit Sub
errGrandeLibro:
        ' After a failed statement in the building phase, execution continues with the next
        ' statement.
        Resume Next
errCreaVista:
        ' The error text is shown and the method ends. If the drop had succeeded, the view is no
        ' longer present at this point.
        MsgBox(Err.Description)
        Exit Sub
    End Sub

End Class
