' Rebuilds the database view EstrazioneBilancioProgetto as a per-account balance extract for one
' reporting project and one currency label, then calls RefreshLinks. StampaBilancioProgettoValuta
' drops the view, builds a CREATE VIEW statement in pp from three UNION ALL branches and runs it.
' The branches read the ledger table named by NomeContabilità and share form state: Check3, the
' DataInizio and DataFine boxes, C_Sede, Id_Area and the opening and closing account ids. The
' first two branches cover mastro 1 or 4 rows (project ids above 10000001, and exactly 10000001),
' and the third covers every other mastro. Vero adds a currency total and currency id to every
' branch, so all three selects keep the same column list.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Sub StampaBilancioProgettoValuta(ByVal DataIni As Date, ByVal DataFin As Date,
                                     ByVal C_Progetto As Double,
                                     ByVal IsoValuta As String,
                                       ByVal Vero As Boolean)
        ' The guards run before the drop, so a call whose dates, project or currency IsNt rejects
        ' leaves the existing view untouched and reports nothing.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub
        ' The drop fails when the view does not exist yet; Resume Next lets that failure pass so
        ' the create still runs.
        On Error Resume Next
        Dim pp = "drop view EstrazioneBilancioProgetto "
        cn.Execute(pp)
        ' From here on, any error jumps to L0, which shows the message and hands the statement
        ' text to SalvaInTxtComando.
        On Error GoTo L0
        pp = "Create view EstrazioneBilancioProgetto as ("

        pp = pp & vbNewLine & " SELECT "
        ' Quotes in the currency label are doubled so it stays one SQL string literal; the label
        ' and both dates become constant columns repeated on every row, in the same position in
        ' all three branches.
        pp = pp & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        pp = pp & vbNewLine & "'" & DataIni & "' as Inizio , "
        pp = pp & vbNewLine & "'" & DataFin & "' as Fine , "
        ' With Id_Area set, every row of this branch reports that fixed area as a literal, and the
        ' GROUP BY below leaves the area out because a constant needs no grouping. Without it, the
        ' area comes from AreaBilProgetti for each row.
        If IsNt(Id_Area) = False Then
            pp = pp & Id_Area & " as IdAreaBil, "
        Else
            pp = pp & vbNewLine & " AreaBilProgetti.IdAreaBil, "
        End If
        pp = pp & vbNewLine & " OrdineBilancio.Ordine, "
        pp = pp & vbNewLine & " OrdineBilancio.IDMacro, "
        pp = pp & vbNewLine & " gruppicoge.IdGruppi, "
        pp = pp & vbNewLine & " OrdineBilancio.Natura, "
        pp = pp & vbNewLine & " gruppicoge.Gruppi, "
        pp = pp & vbNewLine & " gruppicoge.Sottogruppi, "
        pp = pp & vbNewLine & " gruppicoge.category,  "
        pp = pp & vbNewLine & " gruppicoge.Number, "
        pp = pp & vbNewLine & " conti.Contoreport, "
        pp = pp & vbNewLine & " conti.NomeConto AS Dettagli, "

        ' Valuta exists only when Vero is true. The same flag adds P.idValuta to the select and
        ' GROUP BY of all three branches, keeping column count and order equal across the UNION
        ' ALL.
        If Vero = True Then
            pp = pp & vbNewLine & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
        End If
        ' Saldo nets euro deposits against euro withdrawals per group: rows depositing 100 and 20
        ' with 30 withdrawn give 90.00 after the cast to two decimals.
        pp = pp & vbNewLine & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo, "
        pp = pp & " P.idprogettorendiconto "
        pp = pp & vbNewLine & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            pp = pp & vbNewLine & ", P.idValuta "
        End If
        ' This literal column always goes with the idsedecompetenza filter further down, so a
        ' site-filtered view reports that site on every row.
        If IsNt(C_Sede) = False Then
            pp = pp & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        End If
        ' The text from F_AreaBilProg has to open the FROM clause, since this branch writes none
        ' itself. The inner join that follows drops ledger groups with no GruppiCogeRiclCee match.
        pp = pp & vbNewLine & F_AreaBilProg()
        pp = pp & vbNewLine & "        INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
        pp = pp & vbNewLine & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"

        pp = pp & vbNewLine & " WHERE "
        ' First branch: rows of mastro 1 or 4 booked to projects whose id is above 10000001; id
        ' 10000001 itself is left to the second branch.
        pp = pp & vbNewLine & " (conti.idmastro = 1 or  conti.idmastro = 4 ) and  "
        pp = pp & vbNewLine & "( P.idprogetto > 10000001) and "

        ' These two branches take their range from the DataInizio and DataFine boxes, while the
        ' DataIni and DataFin arguments only fill the Inizio and Fine literal columns.
        pp = pp & vbNewLine & " ( P.DataTransazione BETWEEN " & StringaData(DataInizio.Text)
        pp = pp & vbNewLine & " AND " & StringaData(DataFine.Text)
        pp = pp & vbNewLine & " )"

        ' Accounts that AreaBilOng maps to area 4 or 5 are excluded from this branch only.
        pp = pp & vbNewLine & " and not ( EXISTS"
        pp = pp & vbNewLine & " (SELECT  idconto FROM  AreaBilOng ABO "
        pp = pp & vbNewLine & "  WHERE"
        pp = pp & vbNewLine & " ABO.idconto =  P.IdConto"
        pp = pp & vbNewLine & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        pp = pp & vbNewLine & " ))  "

        ' Check3 picks one of two transaction filters, applied identically in all three branches.
        ' Checked keeps only transactions with some row, at the same site and transaction number,
        ' on the opening account from Id_contoApertura. Unchecked drops any transaction with a row
        ' on either closing account, so transaction 7 at site 2 with one line on Id_contoChiusuraE
        ' is left out entirely.
        If Check3.CheckState = CheckState.Checked Then

            pp = pp & vbNewLine & " and ( EXISTS"
            pp = pp & vbNewLine & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
            pp = pp & vbNewLine & "  WHERE"
            pp = pp & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            pp = pp & vbNewLine & " and B.idsede =  P.idsede"
            pp = pp & vbNewLine & " and ("
            pp = pp & vbNewLine & " b.idconto = " & Id_contoApertura()
            pp = pp & vbNewLine & " )))  "
        Else

            pp = pp & vbNewLine & " and (NOT EXISTS"
            pp = pp & vbNewLine & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
            pp = pp & vbNewLine & "  WHERE"
            pp = pp & vbNewLine & " (B.NumeroTransazione =  P.NumeroTransazione"
            pp = pp & vbNewLine & " and B.idsede =  P.idsede"
            pp = pp & vbNewLine & " ) and ("
            pp = pp & vbNewLine & " b.idconto = " & Id_contoChiusuraP
            pp = pp & vbNewLine & " or"
            pp = pp & vbNewLine & " b.idconto = " & Id_contoChiusuraE
            pp = pp & vbNewLine & " )))  "
        End If

        ' The site filter uses idsedecompetenza of the ledger row, not the idsede that matches
        ' transactions in the subquery.
        If IsNt(C_Sede) = False Then
            pp = pp & vbNewLine & " and ("
            pp = pp & " P.idsedecompetenza= " & C_Sede
            pp = pp & vbNewLine & "   )"
        End If

        pp = pp & vbNewLine & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else
            pp = pp & vbNewLine & " AreaBilProgetti.IdAreaBil, "
        End If
        pp = pp & vbNewLine & " OrdineBilancio.Ordine, "
        pp = pp & vbNewLine & " OrdineBilancio.IDMacro, "
        pp = pp & vbNewLine & " gruppicoge.IdGruppi, "
        pp = pp & vbNewLine & " OrdineBilancio.Natura, "
        pp = pp & vbNewLine & " gruppicoge.Gruppi, "
        pp = pp & vbNewLine & " gruppicoge.Sottogruppi, "
        pp = pp & vbNewLine & " gruppicoge.category,  "
        pp = pp & vbNewLine & " gruppicoge.Number, "
        pp = pp & vbNewLine & " conti.Contoreport, "
        pp = pp & vbNewLine & " conti.NomeConto, "
        pp = pp & " P.idprogettorendiconto "
        pp = pp & vbNewLine & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            pp = pp & vbNewLine & ", P.idValuta "
        End If
        ' HAVING compares the grouped idprogettorendiconto with C_Progetto, so only groups of the
        ' requested reporting project survive.
        pp = pp & vbNewLine & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"
        ' UNION ALL, unlike UNION, keeps rows that are identical across branches. Two groups with
        ' equal columns and equal totals both show up.
        pp = pp & vbNewLine & " UNION ALL SELECT "

        pp = pp & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        pp = pp & vbNewLine & "'" & DataIni & "' as Inizio , "
        pp = pp & vbNewLine & "'" & DataFin & "' as Fine , "

        ' The second branch always takes the area from AreaBilOng and ignores Id_Area, unlike the
        ' other two branches.
        pp = pp & vbNewLine & " AreaBilOng.IdAreaBil, "
        pp = pp & vbNewLine & " OrdineBilancio.Ordine, "
        pp = pp & vbNewLine & " OrdineBilancio.IDMacro, "
        pp = pp & vbNewLine & " gruppicoge.IdGruppi, "
        pp = pp & vbNewLine & " OrdineBilancio.Natura, "
        pp = pp & vbNewLine & " gruppicoge.Gruppi, "
        pp = pp & vbNewLine & " gruppicoge.Sottogruppi, "
        pp = pp & vbNewLine & " gruppicoge.category,  "
        pp = pp & vbNewLine & " gruppicoge.Number, "
        pp = pp & vbNewLine & " conti.Contoreport, "
        pp = pp & vbNewLine & " conti.NomeConto AS Dettagli, "
        If Vero = True Then
            pp = pp & vbNewLine & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
        End If
        pp = pp & vbNewLine & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo, "
        pp = pp & " P.idprogettorendiconto "
        pp = pp & vbNewLine & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            pp = pp & vbNewLine & ", P.idValuta "
        End If

        If IsNt(C_Sede) = False Then
            pp = pp & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        End If

        ' The text from F_AreaBilONG opens this branch's FROM clause. The left join keeps ledger
        ' groups that have no GruppiCogeRiclCee match, and those groups get a null conto.
        pp = pp & vbNewLine & F_AreaBilONG()
        pp = pp & vbNewLine & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        pp = pp & vbNewLine & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        pp = pp & vbNewLine & " WHERE "
        pp = pp & vbNewLine & " ( "
        pp = pp & vbNewLine & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        ' Only rows booked to project id 10000001 itself fall in this branch.
        pp = pp & vbNewLine & " ( P.idprogetto = 10000001) ) "
        pp = pp & vbNewLine & " ) and  "

        pp = pp & vbNewLine & " ( P.DataTransazione BETWEEN " & StringaData(DataInizio.Text)
        pp = pp & vbNewLine & " AND " & StringaData(DataFine.Text)
        pp = pp & vbNewLine & " )"
        If Check3.CheckState = CheckState.Checked Then

            pp = pp & vbNewLine & " and ( EXISTS"
            pp = pp & vbNewLine & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
            pp = pp & vbNewLine & "  WHERE"
            pp = pp & vbNewLine & " B.NumeroTransazione =  P.NumeroTransazione"
            pp = pp & vbNewLine & " and B.idsede =  P.idsede"
            pp = pp & vbNewLine & " and ("
            pp = pp & vbNewLine & " b.idconto = " & Id_contoApertura()
            pp = pp & vbNewLine & " )))  "
        Else
            pp = pp & vbNewLine & " and (NOT EXISTS"
            pp = pp & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            pp = pp & vbNewLine & "  WHERE"
            pp = pp & vbNewLine & " (B.NumeroTransazione =  P.NumeroTransazione"
            pp = pp & vbNewLine & " and B.idsede =  P.idsede"
            pp = pp & vbNewLine & " ) and ("
            pp = pp & vbNewLine & " b.idconto = " & Id_contoChiusuraP
            pp = pp & vbNewLine & " or"
            pp = pp & vbNewLine & " b.idconto = " & Id_contoChiusuraE
            pp = pp & vbNewLine & " )))  "
        End If

        If IsNt(C_Sede) = False Then
            pp = pp & vbNewLine & " and ("
            pp = pp & vbNewLine & " P.idsedecompetenza= " & C_Sede
            pp = pp & vbNewLine & "   )"
        End If

        pp = pp & vbNewLine & " GROUP BY "
        pp = pp & vbNewLine & " AreaBilOng.IdAreaBil, "
        pp = pp & vbNewLine & " OrdineBilancio.Ordine, "
        pp = pp & vbNewLine & " OrdineBilancio.IDMacro, "
        pp = pp & vbNewLine & " gruppicoge.IdGruppi, "
        pp = pp & vbNewLine & " OrdineBilancio.Natura, "
        pp = pp & vbNewLine & " gruppicoge.Gruppi, "
        pp = pp & vbNewLine & " gruppicoge.Sottogruppi, "
        pp = pp & vbNewLine & " gruppicoge.category,  "
        pp = pp & vbNewLine & " gruppicoge.Number, "
        pp = pp & vbNewLine & " conti.Contoreport, "
        pp = pp & vbNewLine & " conti.NomeConto, "
        pp = pp & " P.idprogettorendiconto "
        pp = pp & vbNewLine & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            pp = pp & vbNewLine & ", P.idValuta "
        End If
        pp = pp & vbNewLine & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"

        pp = pp & vbNewLine & " UNION ALL SELECT "
        pp = pp & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        pp = pp & vbNewLine & "'" & DataIni & "' as Inizio , "
        pp = pp & vbNewLine & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            pp = pp & Id_Area & " as IdAreaBil, "
        Else
            pp = pp & vbNewLine & " AreeBilanci.IdAreaBil, "
        End If
        pp = pp & vbNewLine & " OrdineBilancio.Ordine, "
        pp = pp & vbNewLine & " OrdineBilancio.IDMacro, "
        pp = pp & vbNewLine & " gruppicoge.IdGruppi, "
        pp = pp & vbNewLine & " OrdineBilancio.Natura, "
        pp = pp & vbNewLine & " gruppicoge.Gruppi, "
        pp = pp & vbNewLine & " gruppicoge.Sottogruppi, "
        pp = pp & vbNewLine & " gruppicoge.category,  "
        pp = pp & vbNewLine & " gruppicoge.Number, "
        pp = pp & vbNewLine & " conti.Contoreport, "
        pp = pp & vbNewLine & " conti.NomeConto AS Dettagli, "
        If Vero = True Then
            pp = pp & vbNewLine & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If
        pp = pp & vbNewLine & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        pp = pp & vbNewLine & "" & " P.idprogettorendiconto"
        pp = pp & vbNewLine & ", GruppiCogeRiclCee.conto"
        If Vero = True Then pp = pp & vbNewLine & ",P.idValuta "
        If IsNt(C_Sede) = False Then
            pp = pp & vbNewLine & ", " & C_Sede & " as idSedeCompetenza"
        End If
        ' The third branch writes its own FROM clause. Both area tables are left-joined, so
        ' accounts without an area mapping still appear, with a null area unless Id_Area supplies
        ' one.
        pp = pp & vbNewLine & " FROM "

        pp = pp & vbNewLine & "        conti INNER JOIN"
        pp = pp & vbNewLine & "        OrdineBilancio INNER JOIN"
        pp = pp & vbNewLine & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        pp = pp & vbNewLine & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        pp = pp & vbNewLine & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        pp = pp & vbNewLine & "        LEFT JOIN  AreaBilOng "
        pp = pp & vbNewLine & "        LEFT JOIN  AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        pp = pp & vbNewLine & "           ON P.IDConto = AreaBilOng.IdConto"
        pp = pp & vbNewLine & "           INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
        pp = pp & vbNewLine & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"
        pp = pp & vbNewLine & " WHERE "
        ' This branch sums every mastro the first two leave out: 2, 3 and anything above 4.
        pp = pp & vbNewLine & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro > 4) and  "

        pp = pp & vbNewLine & " (P.DataTransazione BETWEEN "
        ' The start of the range depends only on the years. DataIni is used when its year is
        ' earlier than the year of F_DataEsercizio; otherwise F_DataEsercizio is used, even when
        ' DataIni comes before it in the same year.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            pp = pp & StringaData(DataIni)
        Else
            pp = pp & StringaData(F_DataEsercizio)
        End If

        ' The end of this branch's range is the DataFin argument, not the DataFine box.
        pp = pp & vbNewLine & " AND " & StringaData(DataFin)
        pp = pp & vbNewLine & " )"

        If Check3.CheckState = CheckState.Checked Then

            pp = pp & vbNewLine & " and ( EXISTS"
            pp = pp & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            pp = pp & vbNewLine & "  WHERE"
            pp = pp & vbNewLine & " B.NumeroTransazione = P.NumeroTransazione"
            pp = pp & vbNewLine & " and B.idsede = P.idsede"
            pp = pp & vbNewLine & " and ("
            pp = pp & vbNewLine & " b.idconto = " & Id_contoApertura()
            pp = pp & vbNewLine & " )))  "
        Else
            pp = pp & vbNewLine & " and (NOT EXISTS"
            pp = pp & vbNewLine & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            pp = pp & vbNewLine & "  WHERE"
            pp = pp & vbNewLine & " (B.NumeroTransazione = P.NumeroTransazione"
            pp = pp & vbNewLine & " and B.idsede = P.idsede"
            pp = pp & vbNewLine & " ) and ("
            pp = pp & vbNewLine & " b.idconto = " & Id_contoChiusuraP
            pp = pp & vbNewLine & " or"
            pp = pp & vbNewLine & " b.idconto = " & Id_contoChiusuraE
            pp = pp & vbNewLine & " )))  "
        End If

        ' Filtering on the project here narrows rows before grouping; the HAVING at the end of the
        ' branch then repeats the same test on the groups.
        If IsNt(C_Progetto) = False Then
            pp = pp & vbNewLine & " and ("
            pp = pp & vbNewLine & " P.idprogettorendiconto= " & C_Progetto
            pp = pp & vbNewLine & "   )"
        End If
        If IsNt(C_Sede) = False Then
            pp = pp & vbNewLine & " and ("
            pp = pp & vbNewLine & " P.idsedecompetenza= " & C_Sede
            pp = pp & vbNewLine & "   )"
        End If

        pp = pp & vbNewLine & " GROUP BY "
        pp = pp & vbNewLine & " OrdineBilancio.Ordine, "
        pp = pp & vbNewLine & " OrdineBilancio.IDMacro, "
        pp = pp & vbNewLine & " gruppicoge.IdGruppi, "
        ' The area is grouped only when it comes from AreeBilanci; with Id_Area set, the constant
        ' column stays out of the GROUP BY.
        If IsNt(Id_Area) = False Then
        Else
            pp = pp & vbNewLine & " AreeBilanci.IdAreaBil, "
        End If
        pp = pp & vbNewLine & " OrdineBilancio.Natura, "
        pp = pp & vbNewLine & " gruppicoge.Gruppi, "
        pp = pp & vbNewLine & " gruppicoge.Sottogruppi, "
        pp = pp & vbNewLine & " gruppicoge.category,  "
        pp = pp & vbNewLine & " gruppicoge.Number, "
        pp = pp & vbNewLine & " conti.Contoreport, "
        pp = pp & vbNewLine & " conti.NomeConto, "
        pp = pp & vbNewLine & " P.idprogettorendiconto"
        pp = pp & vbNewLine & ", GruppiCogeRiclCee.conto"
        If Vero = True Then pp = pp & vbNewLine & ",P.idValuta "
        pp = pp & vbNewLine & " HAVING (((P.idprogettorendiconto)=" & C_Progetto & "))"

        ' This closes the parenthesis opened after "as (" in the CREATE VIEW text.
        pp = pp & vbNewLine & " )"

        On Error GoTo L0
        ' If the execute fails, L0 runs and Resume Next returns to RefreshLinks, so RefreshLinks
        ' is called even when the view was not created.
        cn.Execute(pp)
        RefreshLinks()
        Exit Sub
L0:
        ' Errors raised while building the text also land here. Resume Next continues with the
        ' statement after the failing one, so a partly built pp can still reach the execute.
        MsgBox(Err.Description)
        ' The full statement text, as built so far, is passed to SalvaInTxtComando.
        SalvaInTxtComando(pp)
        Resume Next
    End Sub
End Class
