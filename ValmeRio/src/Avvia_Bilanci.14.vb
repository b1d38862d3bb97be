' Rebuilds a database view of project balance figures from the method's arguments and from state
' held on the form, namely C_Sede, C_Coord, C_Stato, C_Donor, Id_Area, Escluso, the DataInizio and
' DataFine text boxes and the Check3 and Check7 check boxes. The steps run in a fixed order: drop
' the old view, build one long SQL string of three grouped SELECTs, run the CREATE VIEW through
' cn, then call RefreshLinks. Each SELECT adds the same optional columns under the same
' conditions, so the UNION ALL parts keep an equal column count. F_AreaBilProg and F_AreaBilONG
' supply the FROM text for the first two parts, and the third part writes its joins inline.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recreates the view EstrazioneBilancioProgetto as three SELECTs joined by UNION ALL, which
    ''' keeps duplicate rows. The first takes mastri 1 and 4 through the project areas, the second
    ''' takes mastri 1 and 4 of project 10000001 through the organisation areas, and the third takes
    ''' mastri 2, 3 and above 4 from the start of the financial year. If any argument fails IsNt,
    ''' nothing runs.
    ''' </summary>
    Public Sub StampaBilancioProgetto(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String)

        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub


        ' Errors are ignored from here on, so a DROP that fails because the view does not exist
        ' yet does not stop the rebuild.
        On Error Resume Next

        ' The view is dropped first because CREATE VIEW fails when the name already exists.
        Dim Sql As String = "drop view EstrazioneBilancioProgetto "
        EseguiSqlComm(Sql)

        ' The parenthesis opened here wraps all three SELECTs and is closed only at the very end
        ' of the string.
        Sql = "Create view EstrazioneBilancioProgetto as ("

        Sql = Sql & vbCrLf & " SELECT "
        ' Doubling each single quote keeps a quote inside the currency code from ending the SQL
        ' literal.
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are constant columns built from the arguments with the default
        ' Date-to-String conversion. The row filter further down uses the DataInizio and DataFine
        ' text boxes instead, so these columns show the arguments even if the boxes hold other
        ' dates.
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "
        ' When Id_Area is set, a constant area id replaces the area column. The matching GROUP BY
        ' branch then leaves the column out, and the two branches must stay in step or the
        ' grouping fails.
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " conti.Contoreport, "
        Sql = Sql & vbCrLf & " conti.NomeConto AS Dettagli, "
        ' Saldo is deposits minus withdrawals summed per group. For example, rows with deposits
        ' 150.00 and withdrawals 40.25 give 109.75, rounded to two decimals by the cast.
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        Sql = Sql & vbCrLf & " P.idprogettorendiconto "
        Sql = Sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        ' C_Sede wins over C_Coord, and the WHERE filter below makes the same choice, so the
        ' constant column always names the sede actually filtered on.
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        ElseIf Not IsNt(C_Coord) Then
            Sql = Sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
        End If
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        ' IdStato is added whenever C_Stato is set, independently of the sede choice above. The
        ' other two SELECTs test the same condition, so the union keeps the same column count.
        If Not IsNt(C_Stato) Then Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"


        ' The returned text must supply the FROM clause that defines conti, OrdineBilancio,
        ' gruppicoge, AreaBilProgetti and alias P, because the join appended next refers to them.
        Sql = Sql & vbCrLf & F_AreaBilProg()

        ' This is an inner join, so groups with no reclassification row are dropped here, while
        ' the second SELECT uses a LEFT join and keeps them with a null conto.
        Sql = Sql & vbCrLf & "        INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
        Sql = Sql & vbCrLf & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"

        Sql = Sql & vbCrLf & " WHERE "
        Sql = Sql & vbCrLf & " (conti.idmastro = 1 or  conti.idmastro = 4 ) and  "
        ' A project id above 10000001 selects every project above 10000001, and any lower value
        ' selects project 10000001 alone. The HAVING clause then keeps only rows whose
        ' idprogettorendiconto equals C_Progetto. For example, 10000005 keeps rows of projects
        ' above 10000001 that report to 10000005.
        If C_Progetto > 10000001 Then
            Sql = Sql & vbCrLf & "( P.idprogetto > 10000001) and "
        ElseIf IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "( P.idprogetto > 10000001) and "
        Else
            Sql = Sql & vbCrLf & "( P.idprogetto = 10000001) and "

        End If
        ' The period is read from the form's text boxes through CDate, so text that CDate cannot
        ' parse makes this line fail.
        Sql = Sql & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
        Sql = Sql & vbCrLf & " AND " & StringaData(CDate(DataFine.Text))
        Sql = Sql & vbCrLf & " )"

        ' This excludes every posting whose account AreaBilOng maps to an area id above 3.
        Sql = Sql & vbCrLf & " and not ( EXISTS"
        Sql = Sql & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        Sql = Sql & vbCrLf & "  WHERE"
        Sql = Sql & vbCrLf & " ABO.idconto =  P.IdConto"
        Sql = Sql & vbCrLf & " and ABO.idAreaBil >3"
        Sql = Sql & vbCrLf & " ))  "
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & " and (P.idsedecompetenza =  " & C_Sede & ")"
        ElseIf Not IsNt(C_Coord) Then
            Sql = Sql & vbCrLf & " and (P.idsedecompetenza =  " & C_Coord & ")"
        End If


        ' With Check3 checked, only transactions that also have a line, matched by
        ' NumeroTransazione and idsede, on the opening account are kept. With it unchecked,
        ' transactions with a line on either closing account are removed. All three SELECTs repeat
        ' this same choice.
        If Check3.CheckState = CheckState.Checked Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If
        ' The GROUP BY lists every non-aggregated column of the select list. The constant columns
        ' built from the arguments and form fields need no grouping.
        Sql = Sql & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " conti.Contoreport, "
        Sql = Sql & vbCrLf & " conti.NomeConto, "
        Sql = Sql & vbCrLf & " P.idprogettorendiconto "

        Sql = Sql & vbCrLf & ", GruppiCogeRiclCee.conto"

        ' The filter sits in HAVING on a grouped column, so it works the same as a WHERE condition
        ' on idprogettorendiconto.
        Sql = Sql & vbCrLf & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"

        ' The second part maps accounts through the organisation areas and takes only postings of
        ' project 10000001.
        Sql = Sql & vbCrLf & " UNION ALL SELECT "
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " conti.Contoreport, "
        Sql = Sql & vbCrLf & " conti.NomeConto AS Dettagli, "
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        Sql = Sql & vbCrLf & " P.idprogettorendiconto "
        Sql = Sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        ElseIf Not IsNt(C_Coord) Then
            Sql = Sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
        End If
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"


        ' As in the first part, the returned FROM text must define the tables and alias P used
        ' around it, including AreeGeografiche when the C_Coord filter below is applied.
        Sql = Sql & vbCrLf & F_AreaBilONG()

        ' The LEFT join keeps groups that have no reclassification row, so their conto is null.
        Sql = Sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Sql = Sql & vbCrLf & " WHERE "
        Sql = Sql & vbCrLf & " ( "
        Sql = Sql & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        Sql = Sql & vbCrLf & " ( P.idprogetto = 10000001) ) "
        Sql = Sql & vbCrLf & " ) and  "
        Sql = Sql & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
        Sql = Sql & vbCrLf & " AND " & StringaData(CDate(DataFine.Text))
        Sql = Sql & vbCrLf & " )"

        If Check3.CheckState = CheckState.Checked Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " (B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " ) and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If
        ' Combined with the fixed project above, this keeps postings of project 10000001 that are
        ' reported under C_Progetto.
        If Not IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If

        ' With Check7 checked, the sede filter applies to the administrative sede. Otherwise it
        ' applies to the competence sede.
        If Not IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                Sql = Sql & vbCrLf & " and  ("
                Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                Sql = Sql & vbCrLf & "   )"
            Else
                If Escluso Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Sql = Sql & vbCrLf & " OR (P.idsedecompetenza= " & C_Sede & "and p.idsedeamm > 1)"
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                End If

            End If
        ElseIf Not IsNt(C_Coord) Then
            ' A coordination filter accepts the competence sede, the area's principal sede or the
            ' administrative sede.
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            Sql = Sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            Sql = Sql & vbCrLf & "  Or "
            Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Coord
            Sql = Sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Stato) Then

            ' With Check7 unchecked and Escluso false, the condition text comes from SediBilAmm.
            ' Otherwise it comes from SediBilSoloAmm. Both receive alias P and return text that is
            ' appended after " and ".
            If Check7.CheckState = CheckState.Checked = False And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If

            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            End If

        End If
        ' The donor name is matched with LIKE, so any % or _ in C_Donor acts as a wildcard rather
        ' than a literal character.
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' This part has no HAVING, because its project filter was already placed in the WHERE
        ' clause.
        Sql = Sql & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " conti.Contoreport, "
        Sql = Sql & vbCrLf & " conti.NomeConto, "
        Sql = Sql & vbCrLf & " P.idprogettorendiconto "

        Sql = Sql & vbCrLf & ", GruppiCogeRiclCee.conto"

        ' The third part covers mastri 2, 3 and above 4, with its joins written inline rather than
        ' taken from a helper.
        Sql = Sql & vbCrLf & " UNION ALL SELECT "
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            Sql = Sql & Id_Area & " as IdAreaBil, "
        Else
            Sql = Sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " conti.Contoreport, "
        Sql = Sql & vbCrLf & " conti.NomeConto AS Dettagli, "
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        Sql = Sql & vbCrLf & " P.idprogettorendiconto"
        Sql = Sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        ElseIf Not IsNt(C_Coord) Then
            Sql = Sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
        End If
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        ' The joins are nested: OrdineBilancio joins gruppicoge first, and that result joins conti
        ' on the ON clause that follows.
        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto =  P.IDConto "
        ' The join to AreeGeografiche is added only with a coordination filter, and then it drops
        ' postings whose administrative sede has no geographic area row.
        If Not IsNt(C_Coord) Then
            Sql = Sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        ' AreaBilOng and AreeBilanci are left-joined as a pair, so accounts with no area mapping
        ' stay in the result with a null IdAreaBil.
        Sql = Sql & vbCrLf & "        LEFT JOIN  AreaBilOng "
        Sql = Sql & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Sql = Sql & vbCrLf & "           ON  P.IDConto = AreaBilOng.IdConto"

        Sql = Sql & vbCrLf & "           INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
        Sql = Sql & vbCrLf & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"

        Sql = Sql & vbCrLf & " WHERE "
        Sql = Sql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro > 4) and  "
        Sql = Sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' When DataIni falls in a year earlier than the financial-year date, the range starts at
        ' DataIni. Otherwise it starts at F_DataEsercizio(), so a DataIni later in that same year
        ' still counts from the financial-year date.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Sql = Sql & StringaData(DataIni)
        Else
            Sql = Sql & StringaData(F_DataEsercizio())
        End If
        Sql = Sql & vbCrLf & " AND " & StringaData(CDate(DataFine.Text))
        Sql = Sql & vbCrLf & " )"

        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & " and (idsedecompetenza =  " & C_Sede & ")"
        ElseIf Not IsNt(C_Coord) Then
            Sql = Sql & vbCrLf & " and (idsedecompetenza =  " & C_Coord & ")"
        End If


        If Check3.CheckState = CheckState.Checked Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If
        Sql = Sql & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            Sql = Sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " conti.Contoreport, "
        Sql = Sql & vbCrLf & " conti.NomeConto, "
        Sql = Sql & vbCrLf & " P.idprogettorendiconto"
        Sql = Sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        ' Here too, only rows reported under C_Progetto are kept.
        Sql = Sql & vbCrLf & " HAVING ((( P.idprogettorendiconto)="
        Sql = Sql & C_Progetto & "))"
        ' This closes the parenthesis opened right after CREATE VIEW.
        Sql = Sql & vbCrLf & " )"

        ' Error trapping is restored, so a failing CREATE VIEW reaches the caller and RefreshLinks
        ' runs only after the view has been created.
        On Error GoTo 0
        cn.Execute(Sql)
        RefreshLinks()
        Exit Sub

    End Sub


End Class
