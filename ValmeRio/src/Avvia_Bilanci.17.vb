' Builds and recreates the database view EstrazioneBilancioDonor from ledger rows, for the period
' and currency label passed to StampaBilVer. It also applies the form-level filters Id_Area,
' C_Sede, C_Coord, C_Donor and C_Stato and the state of Check3, all of which must be set before
' the call. The view body is one SELECT assembled by string concatenation from three grouped parts
' joined with UNION ALL. The first takes project rows on mastro 1 and 4. The second takes project
' id 10000001 and accounts tied to AreaBilOng areas 4 and 5. The third takes the other mastro
' values, with a start date that depends on F_DataEsercizio. Each part gets its FROM text from
' F_AreaBilProg, F_AreaBilONG or F_AreaBilPatr and repeats the same filters; the old view is
' dropped first, the new one is executed on cn, and CollegaTabelleLinked.RefreshLinks follows.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The result is the view itself, not a return value. The ByRef parameters are only read.
    ''' C_Progetto is the only filter passed in; every other filter is read from members at the
    ''' moment of the call.
    ''' </summary>
    Sub StampaBilVer(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String)
        ' IsNothing.IsNt decides what counts as missing. When any of the three required inputs is
        ' missing, the method returns before the drop runs, so an existing EstrazioneBilancioDonor
        ' is left as it was.
        If IsNothing.IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNothing.IsNt(DataFin) Then
            Exit Sub
        End If
        If IsNothing.IsNt(IsoValuta) Then
            Exit Sub
        End If

        On Error GoTo L0
        ' With Resume Next in effect, a failing drop below does not stop the method, for instance
        ' when the view does not exist yet.
        On Error Resume Next

        Dim Str As String

        ' The drop must come first because Create view fails when a view with that name already
        ' exists. It runs as its own command through EseguiSqlComm, before the new text is built.
        Str = "drop view EstrazioneBilancioDonor "
        ModuliUniversali.EseguiSqlComm(Str)
        Str = "SELECT "
        ' Single quotes are doubled so the value stays one SQL string literal. A label such as
        ' Aid's becomes 'Aid''s'. C_Donor gets the same treatment further down.
        Str = Str & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use VB's default Date-to-String text, which follows the current culture,
        ' and they end up as text columns in the view. The WHERE ranges use
        ' ModuliUniversali.StringaData instead.
        Str = Str & vbCrLf & "'" & DataIni & "' as Inizio , "
        Str = Str & vbCrLf & "'" & DataFin & "' as Fine , "
        ' When Id_Area is set it becomes a literal column and the GROUP BY leaves IdAreaBil out.
        ' Otherwise the table column is selected and grouped, so each area gives its own rows.
        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & vbCrLf & Id_Area & " as IdAreaBil, "

        Else
            Str = Str & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Str = Str & vbCrLf & " OrdineBilancio.Ordine, "
        Str = Str & vbCrLf & " OrdineBilancio.IDMacro, "
        Str = Str & vbCrLf & " gruppicoge.IdGruppi, "
        Str = Str & vbCrLf & " OrdineBilancio.Natura, "
        Str = Str & vbCrLf & " GruppiCogeRiclCee.Conto as Conto, "
        Str = Str & vbCrLf & " gruppicoge.Gruppi, "
        Str = Str & vbCrLf & " gruppicoge.Sottogruppi, "
        Str = Str & vbCrLf & " gruppicoge.budgetitem as Contoreport, "
        Str = Str & vbCrLf & " gruppicoge.Dettagli, "
        ' Saldo is deposits minus withdrawals summed over the group and cast to two decimals. A
        ' group with a 200.00 deposit line and a 50.00 withdrawal line gives 150.00.
        Str = Str & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        ' C_Sede takes precedence over C_Coord: when both are set, only C_Sede is written here and
        ' in the matching WHERE filter. The optional columns are constants, so none of them needs
        ' a GROUP BY entry.
        If Not IsNothing.IsNt(C_Sede) Then
            Str = Str & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Str = Str & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Str = Str & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Str = Str & vbCrLf & ", " & C_Stato & " as IdStato"
        End If


        ' F_AreaBilProg supplies the FROM clause. The select list and the filters refer to P,
        ' conti, gruppicoge, OrdineBilancio, AreaBilProgetti and AreeGeografiche, so that text has
        ' to bring those names into scope. It must also end at a point where the LEFT Join below
        ' can follow.
        Str = Str & vbCrLf & F_AreaBilProg()

        ' A LEFT Join keeps ledger rows whose group has no match in GruppiCogeRiclCee; their Conto
        ' is then null.
        Str = Str & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Str = Str & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Str = Str & vbCrLf & " WHERE "
        ' This part keeps mastro 1 and 4 rows on project ids above 10000001 and drops accounts
        ' that AreaBilOng ties to area 4 or 5. Those rows, and id 10000001 itself, belong to the
        ' second part. For example, a row on project 10000002 whose account is in area 5 is
        ' skipped here and counted there. Ids below 10000001 appear in neither part.
        Str = Str & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Str = Str & vbCrLf & "(P.idprogettorendiconto > 10000001) and "
        ' Between includes both DataIni and DataFin.
        Str = Str & vbCrLf & " P.DataTransazione Between " & ModuliUniversali.StringaData(DataIni)
        Str = Str & vbCrLf & "And " & ModuliUniversali.StringaData(DataFin)
        Str = Str & vbCrLf & " and not ( EXISTS" ' al momento, per tirar fuori alcune "ELLE"
        Str = Str & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        Str = Str & vbCrLf & "  WHERE"
        Str = Str & vbCrLf & " ABO.idconto = P.IdConto"
        Str = Str & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Str = Str & vbCrLf & " ))  "

        ' Check3 chooses between two opposite transaction filters, matched on NumeroTransazione
        ' and idsede in the table named by NomeContabilità. When checked, only transactions with a
        ' line on the account from Id_contoApertura are kept. When unchecked, every transaction
        ' with a line on the account from Id_contoChiusuraP or Id_contoChiusuraE is dropped. All
        ' three parts repeat the same choice.
        If Check3.CheckState = CheckState.Checked Then
            Str = Str & vbCrLf & " and ( EXISTS"

            Str = Str & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Str = Str & vbCrLf & "  WHERE"
            Str = Str & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Str = Str & vbCrLf & " and B.idsede = P.idsede"
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " b.idconto = " & Id_contoApertura()
            Str = Str & vbCrLf & " )))  "
        Else
            Str = Str & vbCrLf & " and (NOT EXISTS"
            Str = Str & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Str = Str & vbCrLf & "  WHERE"
            Str = Str & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Str = Str & vbCrLf & " and B.idsede = P.idsede"
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Str = Str & vbCrLf & " or"
            Str = Str & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Str = Str & vbCrLf & " )))  "
        End If
        ' C_Progetto is a Double joined into the text with VB number formatting; a whole id such
        ' as 10000002 prints without decimals.
        If Not IsNothing.IsNt(C_Progetto) Then
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Str = Str & vbCrLf & "   )"

        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " P.idsedecompetenza= " & C_Sede

            Str = Str & vbCrLf & "   )"
        Else
            ' Without C_Sede, C_Coord matches a row through idsedecompetenza, through the
            ' IdSedePrincipale of its AreeGeografiche row, or through idsedeamm; any one of the
            ' three is enough.
            If Not IsNothing.IsNt(C_Coord) Then
                Str = Str & vbCrLf & " and ("
                Str = Str & vbCrLf & " P.idsedecompetenza= " & C_Coord
                Str = Str & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                Str = Str & vbCrLf & "  Or "
                Str = Str & vbCrLf & " P.idsedeamm= " & C_Coord
                Str = Str & vbCrLf & "   )"
            End If
        End If

        ' With Id_Area set, the project must be listed under that area in AreaBilProgetti. The
        ' extra condition on the joined AreaBilProgetti row also keeps only that area's row, which
        ' agrees with the literal IdAreaBil column above.
        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Str = Str & vbCrLf & " where IdAreaBil =" & Id_Area
            Str = Str & vbCrLf & " and  "

            Str = Str & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Str = Str & vbCrLf & "  ) "
            Str = Str & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If


        ' C_Stato is satisfied when either idsedecompetenza or idsedeamm of the row is an
        ' elencosedi entry with that idstato.
        If Not IsNothing.IsNt(C_Stato) Then
            Str = Str & vbCrLf & " and ( EXISTS"

            Str = Str & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            Str = Str & vbCrLf & "    WHERE"
            Str = Str & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            Str = Str & vbCrLf & "          or es.idsede = P.idsedeamm)"
            Str = Str & vbCrLf & "       and ("
            Str = Str & vbCrLf & "        ES.idstato = " & C_Stato

            Str = Str & vbCrLf & "   )))  "
        End If

        ' The donor test uses like, so % and _ in C_Donor act as wildcards. Without them it is a
        ' plain match under the column's collation.
        If Not IsNothing.IsNt(C_Donor) Then
            Str = Str & vbCrLf & " and ( EXISTS"
            Str = Str & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Str = Str & vbCrLf & "    WHERE"
            Str = Str & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            Str = Str & vbCrLf & "       and ("
            Str = Str & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Str = Str & vbCrLf & "   )))  "
        End If


        ' Every non-aggregate column of the select list has to appear here. The Id_Area literal
        ' and the optional constant columns are left out because they do not vary.
        Str = Str & vbCrLf & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            Str = Str & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If

        Str = Str & vbCrLf & " OrdineBilancio.Ordine, "
        Str = Str & vbCrLf & " OrdineBilancio.IDMacro, "
        Str = Str & vbCrLf & " gruppicoge.IdGruppi, "
        Str = Str & vbCrLf & " OrdineBilancio.Natura, "
        Str = Str & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Str = Str & vbCrLf & " gruppicoge.Gruppi, "
        Str = Str & vbCrLf & " gruppicoge.Sottogruppi, "
        Str = Str & vbCrLf & " gruppicoge.budgetitem , "
        Str = Str & vbCrLf & " gruppicoge.Dettagli "

        ' Groups whose balance nets to zero are removed, so a 150.00 deposit offset by a 150.00
        ' withdrawal yields no row. The test uses the unrounded sum, not the cast Saldo.
        Str = Str & vbCrLf & " Having Not Sum(eurodepositi - europrelievi) = 0"
        ' UNION ALL, so a row produced identically by two parts appears once for each part. All three
        ' parts must emit the same columns in the same order, including the optional ones. The
        ' names come from this first part.
        Str = Str & vbCrLf & " UNION ALL " & " SELECT " ' L'UNION PER I PROGETTI DEGLI ONG
        Str = Str & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Str = Str & vbCrLf & "'" & DataIni & "' as Inizio , "
        Str = Str & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & Id_Area & " as IdAreaBil, "

        Else
            ' Here the area column comes from AreaBilOng, which F_AreaBilONG has to join, and the
            ' GROUP BY of this part uses the same column.
            Str = Str & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Str = Str & vbCrLf & " OrdineBilancio.Ordine, "
        Str = Str & vbCrLf & " OrdineBilancio.IDMacro, "
        Str = Str & vbCrLf & " gruppicoge.IdGruppi, "
        Str = Str & vbCrLf & " OrdineBilancio.Natura, "
        Str = Str & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Str = Str & vbCrLf & " gruppicoge.Gruppi, "
        Str = Str & vbCrLf & " gruppicoge.Sottogruppi, "
        Str = Str & vbCrLf & " gruppicoge.budgetitem, "
        Str = Str & vbCrLf & " gruppicoge.Dettagli, "
        Str = Str & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If Not IsNothing.IsNt(C_Sede) Then
            Str = Str & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Str = Str & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Str = Str & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"

        End If

        If Not IsNothing.IsNt(C_Stato) Then
            Str = Str & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' F_AreaBilONG supplies this part's FROM clause. It has to provide the same names as in
        ' the first part, with AreaBilOng in place of AreaBilProgetti.
        Str = Str & vbCrLf & F_AreaBilONG()
        Str = Str & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Str = Str & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Str = Str & vbCrLf & " WHERE "
        Str = Str & vbCrLf & " ( "
        ' For mastro 1 and 4 this part takes what the first part leaves out: project id 10000001,
        ' or any account AreaBilOng ties to area 4 or 5 whatever its project. The outer
        ' parentheses keep the OR from escaping the date and the later AND filters.
        Str = Str & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        Str = Str & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
        Str = Str & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS" ' al momento, per tirar fuori alcune "ELLE"
        Str = Str & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        Str = Str & vbCrLf & "      WHERE"
        Str = Str & vbCrLf & "      ABO.idconto = P.IdConto"
        Str = Str & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Str = Str & vbCrLf & "  ))  "

        Str = Str & vbCrLf & " ) and  ("
        Str = Str & vbCrLf & " P.DataTransazione Between " & ModuliUniversali.StringaData(DataIni)
        Str = Str & vbCrLf & "And " & ModuliUniversali.StringaData(DataFin) & ")"

        If Check3.CheckState = CheckState.Checked Then
            Str = Str & vbCrLf & " and ( EXISTS"

            Str = Str & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Str = Str & vbCrLf & "  WHERE"
            Str = Str & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Str = Str & vbCrLf & " and B.idsede = P.idsede"
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " b.idconto = " & Id_contoApertura()
            Str = Str & vbCrLf & " )))  "
        Else

            Str = Str & vbCrLf & " and (NOT EXISTS"
            Str = Str & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Str = Str & vbCrLf & "  WHERE"
            Str = Str & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Str = Str & vbCrLf & " and B.idsede = P.idsede"
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Str = Str & vbCrLf & " or"
            Str = Str & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Str = Str & vbCrLf & " )))  "
        End If

        ' Together with the OR above, a C_Progetto other than 10000001 leaves only that project's
        ' rows on accounts in area 4 or 5.
        If Not IsNothing.IsNt(C_Progetto) Then
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Str = Str & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " P.idsedecompetenza= " & C_Sede

            Str = Str & vbCrLf & "   )"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Str = Str & vbCrLf & " and ("
                Str = Str & vbCrLf & " P.idsedecompetenza= " & C_Coord
                Str = Str & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                Str = Str & vbCrLf & "  Or "
                Str = Str & vbCrLf & " P.idsedeamm= " & C_Coord
                Str = Str & vbCrLf & "   )"
            End If
        End If

        ' Only the project's membership is checked here. This part's area column comes from
        ' AreaBilOng, so no AreaBilProgetti row is constrained.
        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Str = Str & vbCrLf & " where IdAreaBil =" & Id_Area
            Str = Str & vbCrLf & " and  "

            Str = Str & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Str = Str & vbCrLf & "  ) "

        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Str = Str & vbCrLf & " and ( EXISTS"

            Str = Str & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            Str = Str & vbCrLf & "    WHERE"
            Str = Str & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            Str = Str & vbCrLf & "          or es.idsede = P.idsedeamm)"
            Str = Str & vbCrLf & "       and ("
            Str = Str & vbCrLf & "        ES.idstato = " & C_Stato

            Str = Str & vbCrLf & "   )))  "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Str = Str & vbCrLf & " and ( EXISTS"
            Str = Str & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Str = Str & vbCrLf & "    WHERE"
            Str = Str & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            Str = Str & vbCrLf & "       and ("
            Str = Str & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Str = Str & vbCrLf & "   )))  "
        End If

        Str = Str & vbCrLf & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else

            ' This grouping column has to match the AreaBilOng.IdAreaBil column selected when no
            ' Id_Area is set.
            Str = Str & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If

        Str = Str & vbCrLf & " OrdineBilancio.Ordine, "
        Str = Str & vbCrLf & " OrdineBilancio.IDMacro, "
        Str = Str & vbCrLf & " gruppicoge.IdGruppi, "
        Str = Str & vbCrLf & " OrdineBilancio.Natura, "
        Str = Str & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Str = Str & vbCrLf & " gruppicoge.Gruppi, "
        Str = Str & vbCrLf & " gruppicoge.Sottogruppi, "
        Str = Str & vbCrLf & " gruppicoge.budgetitem , "
        Str = Str & vbCrLf & " gruppicoge.Dettagli "

        Str = Str & vbCrLf & " Having Not Sum(eurodepositi - europrelievi) = 0"

        Str = Str & vbCrLf & " UNION ALL " & " SELECT " ' L'UNION PER I PATRIMONIALI
        Str = Str & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Str = Str & vbCrLf & "'" & DataIni & "' as Inizio , "
        Str = Str & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & Id_Area & " as IdAreaBil, "

        Else
            ' In this part the area column comes from AreeBilanci, which F_AreaBilPatr has to
            ' join.
            Str = Str & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Str = Str & vbCrLf & " OrdineBilancio.Ordine, "
        Str = Str & vbCrLf & " OrdineBilancio.IDMacro, "
        Str = Str & vbCrLf & " gruppicoge.IdGruppi, "
        Str = Str & vbCrLf & " OrdineBilancio.Natura, "
        Str = Str & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Str = Str & vbCrLf & " gruppicoge.Gruppi, "
        Str = Str & vbCrLf & " gruppicoge.Sottogruppi, "
        Str = Str & vbCrLf & " gruppicoge.budgetitem, "
        Str = Str & vbCrLf & " gruppicoge.Dettagli, "
        Str = Str & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If Not IsNothing.IsNt(C_Sede) Then
            Str = Str & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Str = Str & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Str = Str & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"

        End If

        If Not IsNothing.IsNt(C_Stato) Then
            Str = Str & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' F_AreaBilPatr supplies the third FROM clause, and the same names used by the first two
        ' parts have to be in scope after it.
        Str = Str & vbCrLf & F_AreaBilPatr()
        Str = Str & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Str = Str & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Str = Str & vbCrLf & " WHERE "
        ' Mastro 2, 3 and any value above 4 go to this part; mastro 1 and 4 are handled only by
        ' the first two.
        Str = Str & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        Str = Str & vbCrLf & " (P.DataTransazione BETWEEN "

        ' Only the years are compared. If DataIni lies in an earlier year than F_DataEsercizio(),
        ' the range starts at DataIni. Otherwise it starts at F_DataEsercizio's date, even when
        ' DataIni is later in that same year, so these rows accumulate from that date up to
        ' DataFin.
        If Year(DataIni) < Year(Funzioni_datadefinitiva.F_DataEsercizio()) Then
            Str = Str & ModuliUniversali.StringaData(DataIni)
        Else
            Str = Str & ModuliUniversali.StringaData(Funzioni_datadefinitiva.F_DataEsercizio())
        End If
        Str = Str & vbCrLf & " AND " & ModuliUniversali.StringaData(DataFin)
        Str = Str & vbCrLf & " )"
        ' The opening and closing filter is applied here in the same way as in the other two
        ' parts.
        If Check3.CheckState = CheckState.Checked Then
            Str = Str & vbCrLf & " and ( EXISTS"

            Str = Str & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Str = Str & vbCrLf & "  WHERE"
            Str = Str & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Str = Str & vbCrLf & " and B.idsede = P.idsede"
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " b.idconto = " & Id_contoApertura()
            Str = Str & vbCrLf & " )))  "
        Else

            Str = Str & vbCrLf & " and (NOT EXISTS"
            Str = Str & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Str = Str & vbCrLf & "  WHERE"
            Str = Str & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Str = Str & vbCrLf & " and B.idsede = P.idsede"
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Str = Str & vbCrLf & " or"
            Str = Str & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Str = Str & vbCrLf & " )))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Str = Str & vbCrLf & "   )"

        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Str = Str & vbCrLf & " and ("
            Str = Str & vbCrLf & " P.idsedecompetenza= " & C_Sede
            Str = Str & vbCrLf & "   )"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Str = Str & vbCrLf & " and ("
                Str = Str & vbCrLf & " P.idsedecompetenza= " & C_Coord
                Str = Str & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                Str = Str & vbCrLf & "  Or "
                Str = Str & vbCrLf & " P.idsedeamm= " & C_Coord
                Str = Str & vbCrLf & "   )"
            End If
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Str = Str & vbCrLf & " where IdAreaBil =" & Id_Area
            Str = Str & vbCrLf & " and  "

            Str = Str & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Str = Str & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            Str = Str & vbCrLf & " and ( EXISTS"

            Str = Str & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            Str = Str & vbCrLf & "    WHERE"
            Str = Str & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            Str = Str & vbCrLf & "          or es.idsede = P.idsedeamm)"
            Str = Str & vbCrLf & "       and ("
            Str = Str & vbCrLf & "        ES.idstato = " & C_Stato

            Str = Str & vbCrLf & "   )))  "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Str = Str & vbCrLf & " and ( EXISTS"
            Str = Str & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Str = Str & vbCrLf & "    WHERE"
            Str = Str & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            Str = Str & vbCrLf & "       and ("
            Str = Str & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Str = Str & vbCrLf & "   )))  "
        End If


        If Not IsNothing.IsNt(Id_Area) Then
            Str = Str & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Str = Str & vbCrLf & " where IdAreaBil =" & Id_Area
            Str = Str & vbCrLf & " and  "

            Str = Str & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Str = Str & vbCrLf & "  ) "
        End If
        ' The grouping column AreeBilanci.IdAreaBil matches the column selected when no Id_Area is
        ' set.
        Str = Str & vbCrLf & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else

            Str = Str & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If

        Str = Str & vbCrLf & " OrdineBilancio.Ordine, "
        Str = Str & vbCrLf & " OrdineBilancio.IDMacro, "
        Str = Str & vbCrLf & " gruppicoge.IdGruppi, "
        Str = Str & vbCrLf & " OrdineBilancio.Natura, "
        Str = Str & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Str = Str & vbCrLf & " gruppicoge.Gruppi, "
        Str = Str & vbCrLf & " gruppicoge.Sottogruppi, "
        Str = Str & vbCrLf & " gruppicoge.budgetitem , "
        Str = Str & vbCrLf & " gruppicoge.Dettagli "

        Str = Str & vbCrLf & " Having Not Sum(eurodepositi - europrelievi) = 0"

        ' Sql is not declared in this method, so the complete statement stays in it after the
        ' call. The three-part SELECT is wrapped in parentheses as the view body.
        Sql = "Create view EstrazioneBilancioDonor as ("

        Sql = Sql & vbCrLf & Str & vbCrLf

        Sql = Sql & " ) "

        ' The handler is cleared before the create, so a failed Create view reaches the caller
        ' and RefreshLinks runs only after it succeeds.
        On Error GoTo 0
        cn.Execute(Sql)

        CollegaTabelleLinked.RefreshLinks()


        Exit Sub
L0:
        ' L0 passes the statement text to SalvaInTxtComando, and Resume Next continues with the
        ' statement after the one that failed.
        ModuliUniversali.SalvaInTxtComando(Sql)
        Resume Next

    End Sub


End Class
