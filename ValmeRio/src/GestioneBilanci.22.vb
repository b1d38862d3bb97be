' Builds the database view EstrazioneBilancioRpt, which sums transaction amounts per balance group
' and account over a period, with several optional filters. The routine first drops the old view.
' It then assembles a single CREATE VIEW text from three SELECTs joined by UNION ALL: project
' transactions on mastro 1 or 4; mastro 1 or 4 rows tied to project 10000001 or to area 4 or 5
' accounts; and all other mastri, counted from the exercise start. Each part applies the same site
' or state, opening or closing, project, area and donor filters. Id_Area, NomeContabilità and cn
' are read from outside the method and must hold their values before the call; Escluso and
' StringaUtile are written.
Partial Module GestioneBilanci

    ''' <summary>
    ''' The parameters are passed ByRef, but none is assigned here, and the Check flags are only
    ''' compared against 0 and 1. C_Progetto, C_Sede, C_Stato and C_Donor are optional: when IsNt is
    ''' True for one of them, it adds neither its column nor its filter to any of the three parts.
    ''' </summary>
    Public Sub StampaBilancioBLAgenzia(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double,
                               ByRef IsoValuta As String, ByRef C_Sede As Double,
                               ByRef Check3 As Integer, ByRef C_Stato As Double,
                               ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer,
                               ByRef Check7 As Integer)
        ' A missing start date, end date or currency ends the call silently, before the drop, so
        ' the existing view is left exactly as it was and no error reaches the caller.
        If IsNt(DataIni) = True Then Exit Sub
        If IsNt(DataFin) = True Then Exit Sub
        If IsNt(IsoValuta) = True Then Exit Sub
        On Error GoTo ERR_lAB

        Dim Daa As String

        ' The view is dropped so that the CREATE VIEW below can reuse its name. When no view
        ' exists yet, any error the drop raises goes to the handler and the build simply
        ' continues.
        Daa = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(Daa)

        ' Escluso is not declared in this method, so it is shared state that keeps its value after
        ' the call. It records Check1 and later selects the administrative-site filter and the
        ' ESoloLocoRifatta clause in all three parts.
        Escluso = False
        If Check1 = 1 Then
            Escluso = True
        End If

        Daa = "Create view EstrazioneBilancioRpt as ("
        Daa = Daa & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' The currency and the period are written into every row as constant columns. Doubling
        ' single quotes stops an apostrophe in IsoValuta from closing the SQL string early.
        Daa = Daa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine hold the dates as Visual Basic turns a Date into text, while the WHERE
        ' clause uses StringaData, so the two formats need not match.
        Daa = Daa & vbCrLf & "'" & DataIni & "' as Inizio , "
        Daa = Daa & vbCrLf & "'" & DataFin & "' as Fine , "
        ' With Id_Area set, every row carries that number as a constant area and GROUP BY leaves
        ' the area out. Without it, the area comes from the project's link in AreaBilProgetti and
        ' becomes a grouping column.
        If IsNt(Id_Area) = False Then
            Daa = Daa & Id_Area & " as IdAreaBil, "
        Else
            Daa = Daa & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Daa = Daa & vbCrLf & " OrdineBilancio.Ordine, "
        Daa = Daa & vbCrLf & " OrdineBilancio.IDMacro, "
        Daa = Daa & vbCrLf & " gruppicoge.IdGruppi, "
        Daa = Daa & vbCrLf & " OrdineBilancio.Natura, "
        Daa = Daa & vbCrLf & " gruppicoge.Gruppi, "
        Daa = Daa & vbCrLf & " gruppicoge.Sottogruppi, "
        ' For a single project, amounts are reported per account. Otherwise, accounts are folded
        ' into their group's budget item and detail, aliased to the same column names so the view
        ' has the same columns either way.
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " conti.Contoreport, "
            Daa = Daa & vbCrLf & " conti.NomeConto, "
        Else
            Daa = Daa & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            Daa = Daa & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        ' Saldo is deposits minus withdrawals, summed per group and cast to two decimals. For
        ' example, a row with 150.00 in and 40.25 out plus a row with 0 in and 10.00 out give
        ' 99.75.
        Daa = Daa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & ", P.idprogettorendiconto"
        End If
        ' When a site is given, idsedecompetenza is both selected and grouped, so one requested
        ' site can yield a separate row for each competence site found. Id_Sede then repeats the
        ' requested site as a constant.
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        ' Donor and IdStato only echo the filters as constants, which is why they need no GROUP BY
        ' entry.
        If IsNt(C_Donor) = False Then
            Daa = Daa & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            Daa = Daa & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        Daa = Daa & vbCrLf & " FROM "
        ' The nested inner joins link each account to its group and, through the group, to its
        ' ordering row. An account without a matching group or OrdineBilancio row drops out
        ' entirely.
        Daa = Daa & vbCrLf & "        conti INNER JOIN"
        Daa = Daa & vbCrLf & "        OrdineBilancio INNER JOIN"
        Daa = Daa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Daa = Daa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità names the transaction source. The same name is reused in the opening and
        ' closing subqueries, so those tests read the same ledger as the main rows.
        Daa = Daa & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' The area joins are LEFT, so a project with no area still counts, with a null IdAreaBil.
        ' A project listed under two areas joins twice unless Id_Area narrows it further down.
        Daa = Daa & vbCrLf & "        LEFT JOIN  AreaBilProgetti "
        Daa = Daa & vbCrLf & "        ON  P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        Daa = Daa & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        Daa = Daa & vbCrLf & " WHERE "
        ' Part one keeps mastro 1 and 4 rows of ordinary projects. A project id of 10000002
        ' qualifies, 10000001 is left to part two, and lower ids are taken only when part two's
        ' account rule picks them.
        Daa = Daa & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Daa = Daa & vbCrLf & "( P.idprogettorendiconto > 10000001) and "
        Daa = Daa & vbCrLf & " P.DataTransazione Between "
        Daa = Daa & StringaData(DataIni)
        Daa = Daa & vbCrLf & " And "
        Daa = Daa & StringaData(DataFin)
        'tolgo le transazioni riguardanti i progetti
        Daa = Daa & vbCrLf & " and not ( EXISTS"
        ' Accounts listed under area 4 or 5 in AreaBilOng are kept out here because part two takes
        ' them whatever their project. This way no mastro 1 or 4 row is counted in both parts.
        Daa = Daa & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        Daa = Daa & vbCrLf & "  WHERE"
        Daa = Daa & vbCrLf & " ABO.idconto =  P.IdConto"
        Daa = Daa & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Daa = Daa & vbCrLf & " ))  "

        ' A given state overrides the site filter, so the site then only adds output columns. With
        ' Check7 at 0 and no exclusion the clause comes from SediBilAmm, otherwise from
        ' SediBilSoloAmm, both built on alias P; StringaUtile keeps the text after the call.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Daa = Daa & vbCrLf & " and "
                    Daa = Daa & vbCrLf & StringaUtile
                End If
            Else

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Daa = Daa & vbCrLf & " and "
                    Daa = Daa & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then

                ' Exclusion mode or Check7 = 1 matches rows on the administrative site alone.
                If Escluso = True Or Check7 = 1 Then
                    Daa = Daa & vbCrLf & " and ("
                    Daa = Daa & vbCrLf & " P.idsedeamm= " & C_Sede
                    Daa = Daa & vbCrLf & "   )"
                Else
                    ' Otherwise a row matches on its competence site, or also on its
                    ' administrative site unless Check2 is 1. For example, with site 7 and Check2
                    ' = 0, a row with competence site 3 and administrative site 7 still counts.
                    Daa = Daa & vbCrLf & " and ("
                    Daa = Daa & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then ' escludo le sedi amministrative
                        Daa = Daa & vbCrLf & "  Or "
                        Daa = Daa & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Daa = Daa & vbCrLf & "   )"
                End If
            End If
        End If
        ' controllo se ci sono voci da escludere
        If Escluso = True Then
            ' ESoloLocoRifatta's text is appended with no connector in front, so that text has to
            ' supply its own leading operator for the SQL to stay valid.
            Daa = Daa & ESoloLocoRifatta(C_Sede)
        End If
        ' fine modifica 
        If Check3 = 1 Then
            ' Check3 = 1 keeps only transactions that also have a line on the opening account,
            ' matched on transaction number and site, so only opening transactions are summed. Any
            ' other value drops every transaction that has a line on either closing account.
            Daa = Daa & vbCrLf & " and ( EXISTS"
            Daa = Daa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Daa = Daa & vbCrLf & "  WHERE"
            Daa = Daa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Daa = Daa & vbCrLf & " and B.idsede =  P.idsede"
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoApertura()
            Daa = Daa & vbCrLf & " )))  "
        Else
            Daa = Daa & vbCrLf & " and (NOT EXISTS"
            Daa = Daa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Daa = Daa & vbCrLf & "  WHERE"
            Daa = Daa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Daa = Daa & vbCrLf & " and B.idsede =  P.idsede"
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Daa = Daa & vbCrLf & " or"
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Daa = Daa & vbCrLf & " )))  "
        End If
        ' The Double is written as Visual Basic prints it, so a whole id such as 10000002 appears
        ' without decimals.
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Daa = Daa & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            ' The transaction's project must belong to the requested area in AreaBilProgetti.
            Daa = Daa & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Daa = Daa & vbCrLf & " where IdAreaBil =" & Id_Area
            Daa = Daa & vbCrLf & " and  "
            Daa = Daa & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Daa = Daa & vbCrLf & "  ) "
            ' In this part only, the joined AreaBilProgetti row must itself carry the area. A
            ' project listed under several areas therefore contributes one joined row here instead
            ' of one per area; the other two parts check only the EXISTS.
            Daa = Daa & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If
        If IsNt(C_Donor) = False Then
            Daa = Daa & vbCrLf & " and ( EXISTS"
            Daa = Daa & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Daa = Daa & vbCrLf & "    WHERE"
            Daa = Daa & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Daa = Daa & vbCrLf & "       and ("
            ' The donor is matched with LIKE, so % and _ in C_Donor act as wildcards. Without
            ' them, the whole financier name has to match.
            Daa = Daa & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Daa = Daa & vbCrLf & "   )))  "
        End If
        Daa = Daa & vbCrLf & " GROUP BY "
        ' When Id_Area is set the area is a constant and is not grouped. The list that follows
        ' must cover every non-constant selected column, in step with the SELECT above.
        If IsNt(Id_Area) = False Then
        Else
            Daa = Daa & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Daa = Daa & vbCrLf & " OrdineBilancio.Ordine, "
        Daa = Daa & vbCrLf & " OrdineBilancio.IDMacro, "
        Daa = Daa & vbCrLf & " gruppicoge.IdGruppi, "
        Daa = Daa & vbCrLf & " OrdineBilancio.Natura, "
        Daa = Daa & vbCrLf & " gruppicoge.Gruppi, "
        Daa = Daa & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " conti.Contoreport, "
            Daa = Daa & vbCrLf & " conti.NomeConto "
        Else
            Daa = Daa & vbCrLf & " gruppicoge.BudgetItem, "
            Daa = Daa & vbCrLf & " gruppicoge.Dettagli "
        End If
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", P.idsedecompetenza"
        End If
        ' UNION needs the same number and order of columns in all three parts. Each optional
        ' column (idprogettorendiconto, idsedecompetenza, Id_Sede, Donor, IdStato) must be added
        ' under the same condition and in the same place in each part. UNION ALL keeps rows that
        ' come out identical in every column.
        Daa = Daa & vbCrLf & " UNION ALL "
        ' Part two repeats part one's columns in the same order. Only the area source differs:
        ' here it comes from the account's link in AreaBilOng rather than from the project.
        Daa = Daa & "SELECT   TOP (100) PERCENT "
        Daa = Daa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Daa = Daa & vbCrLf & "'" & DataIni & "' as Inizio , "
        Daa = Daa & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            Daa = Daa & Id_Area & " as IdAreaBil, "
        Else
            Daa = Daa & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Daa = Daa & vbCrLf & " OrdineBilancio.Ordine, "
        Daa = Daa & vbCrLf & " OrdineBilancio.IDMacro, "
        Daa = Daa & vbCrLf & " gruppicoge.IdGruppi, "
        Daa = Daa & vbCrLf & " OrdineBilancio.Natura, "
        Daa = Daa & vbCrLf & " gruppicoge.Gruppi, "
        Daa = Daa & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " conti.Contoreport, "
            Daa = Daa & vbCrLf & " conti.NomeConto, "
        Else
            Daa = Daa & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            Daa = Daa & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        Daa = Daa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNt(C_Donor) = False Then
            Daa = Daa & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            Daa = Daa & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        Daa = Daa & vbCrLf & " FROM "
        Daa = Daa & vbCrLf & "        conti INNER JOIN"
        Daa = Daa & vbCrLf & "        OrdineBilancio INNER JOIN"
        Daa = Daa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Daa = Daa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Daa = Daa & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' This nested LEFT JOIN attaches area data by account, not by project. An account listed
        ' under two areas gives two joined rows, so its amounts appear once under each area.
        Daa = Daa & vbCrLf & "        LEFT JOIN  AreaBilOng "
        Daa = Daa & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Daa = Daa & vbCrLf & "           ON  P.IDConto = AreaBilOng.IdConto"
        Daa = Daa & vbCrLf & " WHERE "
        Daa = Daa & vbCrLf & " ( "
        Daa = Daa & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' The second part takes rows with idprogettorendiconto = 10000001 on mastro 1 or 4. It
        ' also takes mastro 1 or 4 rows whose account is listed in AreaBilOng under area 4 or 5,
        ' whatever their project.
        Daa = Daa & vbCrLf & " ( P.idprogettorendiconto = 10000001) ) "
        Daa = Daa & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        Daa = Daa & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        Daa = Daa & vbCrLf & "      WHERE"
        Daa = Daa & vbCrLf & "      ABO.idconto =  P.IdConto"
        Daa = Daa & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Daa = Daa & vbCrLf & "  ))  "
        Daa = Daa & vbCrLf & " ) and  "

        Daa = Daa & vbCrLf & " P.DataTransazione Between "
        Daa = Daa & StringaData(DataIni)
        Daa = Daa & vbCrLf & " And "
        Daa = Daa & StringaData(DataFin)

        ' The site or state, exclusion, opening or closing, project and donor filters repeat part
        ' one's exactly. A change made to any one part must be carried into the other two.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Daa = Daa & vbCrLf & " and "
                    Daa = Daa & vbCrLf & StringaUtile
                End If
            Else

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Daa = Daa & vbCrLf & " and "
                    Daa = Daa & vbCrLf & StringaUtile
                End If
            End If
        Else

            If IsNt(C_Sede) = False Then

                If Escluso = True Or Check7 = 1 Then
                    Daa = Daa & vbCrLf & " and ("
                    Daa = Daa & vbCrLf & " P.idsedeamm= " & C_Sede
                    Daa = Daa & vbCrLf & "   )"
                Else
                    Daa = Daa & vbCrLf & " and ("
                    Daa = Daa & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then ' escludo le sedi amministrative
                        Daa = Daa & vbCrLf & "  Or "
                        Daa = Daa & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Daa = Daa & vbCrLf & "   )"
                End If
            End If
        End If
        ' controllo se ci sono voci da escludere
        If Escluso = True Then
            Daa = Daa & ESoloLocoRifatta(C_Sede)
        End If
        ' fine modifica 
        If Check3 = 1 Then
            Daa = Daa & vbCrLf & " and ( EXISTS"
            Daa = Daa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Daa = Daa & vbCrLf & "  WHERE"
            Daa = Daa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Daa = Daa & vbCrLf & " and B.idsede =  P.idsede"
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoApertura()
            Daa = Daa & vbCrLf & " )))  "
        Else
            Daa = Daa & vbCrLf & " and (NOT EXISTS"
            Daa = Daa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Daa = Daa & vbCrLf & "  WHERE"
            Daa = Daa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Daa = Daa & vbCrLf & " and B.idsede =  P.idsede"
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Daa = Daa & vbCrLf & " or"
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Daa = Daa & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Daa = Daa & vbCrLf & "   )"
        End If
        ' AreaBilProgetti is not joined in this part, so only the EXISTS test restricts rows by
        ' area.
        If IsNt(Id_Area) = False Then
            Daa = Daa & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Daa = Daa & vbCrLf & " where IdAreaBil =" & Id_Area
            Daa = Daa & vbCrLf & " and  "
            Daa = Daa & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Daa = Daa & vbCrLf & "  ) "
        End If
        If IsNt(C_Donor) = False Then
            Daa = Daa & vbCrLf & " and ( EXISTS"
            Daa = Daa & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Daa = Daa & vbCrLf & "    WHERE"
            Daa = Daa & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Daa = Daa & vbCrLf & "       and ("
            Daa = Daa & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Daa = Daa & vbCrLf & "   )))  "
        End If
        Daa = Daa & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            ' The grouping area matches the column selected above, taken from AreaBilOng.
            Daa = Daa & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Daa = Daa & vbCrLf & " OrdineBilancio.Ordine, "
        Daa = Daa & vbCrLf & " OrdineBilancio.IDMacro, "
        Daa = Daa & vbCrLf & " gruppicoge.IdGruppi, "
        Daa = Daa & vbCrLf & " OrdineBilancio.Natura, "
        Daa = Daa & vbCrLf & " gruppicoge.Gruppi, "
        Daa = Daa & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " conti.Contoreport, "
            Daa = Daa & vbCrLf & " conti.NomeConto "
        Else
            Daa = Daa & vbCrLf & " gruppicoge.BudgetItem, "
            Daa = Daa & vbCrLf & " gruppicoge.Dettagli "
        End If
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", P.idsedecompetenza"
        End If
        Daa = Daa & vbCrLf & "  UNION ALL "
        ' Part three takes its area from AreeBilanci, reached through the account's AreaBilOng
        ' link. When an account has no link, its area is null.
        Daa = Daa & "SELECT  TOP (100) PERCENT "
        Daa = Daa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Daa = Daa & vbCrLf & "'" & DataIni & "' as Inizio , "
        Daa = Daa & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            Daa = Daa & Id_Area & " as IdAreaBil, "
        Else
            Daa = Daa & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Daa = Daa & vbCrLf & " OrdineBilancio.Ordine, "
        Daa = Daa & vbCrLf & " OrdineBilancio.IDMacro, "
        Daa = Daa & vbCrLf & " gruppicoge.IdGruppi, "
        Daa = Daa & vbCrLf & " OrdineBilancio.Natura, "
        Daa = Daa & vbCrLf & " gruppicoge.Gruppi, "
        Daa = Daa & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " conti.Contoreport, "
            Daa = Daa & vbCrLf & " conti.NomeConto, "
        Else
            Daa = Daa & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            Daa = Daa & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        Daa = Daa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNt(C_Donor) = False Then
            Daa = Daa & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            Daa = Daa & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        Daa = Daa & vbCrLf & " FROM "
        Daa = Daa & vbCrLf & "        conti INNER JOIN"
        Daa = Daa & vbCrLf & "        OrdineBilancio INNER JOIN"
        Daa = Daa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Daa = Daa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Daa = Daa & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Daa = Daa & vbCrLf & "        LEFT JOIN  AreaBilOng "
        Daa = Daa & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        Daa = Daa & vbCrLf & "           ON  P.IDConto = AreaBilOng.IdConto"
        Daa = Daa & vbCrLf & " WHERE "
        ' Part three covers every mastro except 1 and 4. A mastro of 0 or below falls into none of
        ' the three parts.
        Daa = Daa & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        Daa = Daa & vbCrLf & " ( P.DataTransazione BETWEEN "
        'devo verificare il raffronto perchè se la procedura è fatta in modo corretta non ho problemi
        ' Ma spesso se ci sono problemi di date devo risolvere per poter procedere alla stampa
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Daa = Daa & StringaData(DataIni)
        Else
            Daa = Daa & StringaData(F_DataEsercizio())
        End If

        ' The end bound is DataFin in every part, so only the start differs between part three and
        ' the first two.
        Daa = Daa & vbCrLf & " AND " & StringaData(DataFin)
        Daa = Daa & vbCrLf & " )"
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Daa = Daa & vbCrLf & " and "
                    Daa = Daa & vbCrLf & StringaUtile
                End If
            Else

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Daa = Daa & vbCrLf & " and "
                    Daa = Daa & vbCrLf & StringaUtile
                End If
            End If
        Else

            If IsNt(C_Sede) = False Then

                If Escluso = True Or Check7 = 1 Then
                    Daa = Daa & vbCrLf & " and ("
                    Daa = Daa & vbCrLf & " P.idsedeamm= " & C_Sede
                    Daa = Daa & vbCrLf & "   )"
                Else
                    Daa = Daa & vbCrLf & " and ("
                    Daa = Daa & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then ' escludo le sedi amministrative
                        Daa = Daa & vbCrLf & "  Or "
                        Daa = Daa & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Daa = Daa & vbCrLf & "   )"
                End If
            End If
        End If
        ' controllo se ci sono voci da escludere
        If Escluso = True Then
            Daa = Daa & ESoloLocoRifatta(C_Sede)
        End If
        ' fine modifica 
        If Check3 = 1 Then
            ' As in the other parts, Check3 chooses between keeping only opening transactions and
            ' removing closing ones.
            Daa = Daa & vbCrLf & " and ( EXISTS"
            Daa = Daa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Daa = Daa & vbCrLf & "  WHERE"
            Daa = Daa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Daa = Daa & vbCrLf & " and B.idsede =  P.idsede"
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoApertura()
            Daa = Daa & vbCrLf & " )))  "
        Else
            Daa = Daa & vbCrLf & " and (NOT EXISTS"
            Daa = Daa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Daa = Daa & vbCrLf & "  WHERE"
            Daa = Daa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Daa = Daa & vbCrLf & " and B.idsede =  P.idsede"
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Daa = Daa & vbCrLf & " or"
            Daa = Daa & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Daa = Daa & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " and ("
            Daa = Daa & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Daa = Daa & vbCrLf & "   )"
        End If
        ' The area test here again checks only that the project belongs to the area.
        If IsNt(Id_Area) = False Then
            Daa = Daa & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Daa = Daa & vbCrLf & " where IdAreaBil =" & Id_Area
            Daa = Daa & vbCrLf & " and  "
            Daa = Daa & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Daa = Daa & vbCrLf & "  ) "
        End If
        If IsNt(C_Donor) = False Then
            Daa = Daa & vbCrLf & " and ( EXISTS"
            Daa = Daa & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Daa = Daa & vbCrLf & "    WHERE"
            Daa = Daa & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Daa = Daa & vbCrLf & "       and ("
            Daa = Daa & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Daa = Daa & vbCrLf & "   )))  "
        End If
        Daa = Daa & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            ' The grouping area must be AreeBilanci.IdAreaBil to match this part's selected area
            ' column.
            Daa = Daa & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Daa = Daa & vbCrLf & " OrdineBilancio.Ordine, "
        Daa = Daa & vbCrLf & " OrdineBilancio.IDMacro, "
        Daa = Daa & vbCrLf & " gruppicoge.IdGruppi, "
        Daa = Daa & vbCrLf & " OrdineBilancio.Natura, "
        Daa = Daa & vbCrLf & " gruppicoge.Gruppi, "
        Daa = Daa & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & " conti.Contoreport, "
            Daa = Daa & vbCrLf & " conti.NomeConto "
        Else
            Daa = Daa & vbCrLf & " gruppicoge.BudgetItem, "
            Daa = Daa & vbCrLf & " gruppicoge.Dettagli "
        End If
        If IsNt(C_Progetto) = False Then
            Daa = Daa & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            Daa = Daa & vbCrLf & ", P.idsedecompetenza"
        End If
        ' This closes the parenthesis opened after AS in the CREATE VIEW text.
        Daa = Daa & vbCrLf & " ) "
        On Error GoTo 0
        ' The view is the method's only output; nothing is returned to the caller.
        cn.Execute(Daa)
        ' Exit Sub keeps a successful run from falling through into the handler below.
        Exit Sub
ERR_lAB:
        ' Errors before the create resume at the next statement. An error from the create itself
        ' is passed on to the caller.
        Resume Next
    End Sub

End Module
