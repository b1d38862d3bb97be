' Rebuilds the SQL view EstrazioneBilancioRpt from ledger rows in the table named by
' NomeContabilità. It drops any existing view, then creates a new one as a UNION of two grouped
' selections. The first half takes accounts whose idmastro is 1 or 4 over DataIni to DataFin. The
' second half takes idmastro 2, 3 or above 4, and its start date may move to F_DataEsercizio. Both
' halves apply the same site, state, exclusion, cash, project, area and donor filters, so any
' filter change must be made in both copies. Escluso, StringaUtile and Id_Area are not local, so
' the method reads or writes state held outside itself.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Only assembles and runs SQL and changes no argument, despite ByRef. Check1 = 1 sets Escluso.
    ''' Check2 = 1 limits the site test to competence. Check3 = 1 switches the cash subquery to the
    ''' opening account. Check7 = 1 forces the administrative-site branches.
    ''' </summary>
    Public Sub StampaBilancioPdCProEasy(ByRef DataIni As DateTime, ByRef DataFin As DateTime, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' If IsNt holds for either date or the currency, the method returns before the drop, so
        ' the previous view is left unchanged.
        If IsNt(DataIni) = True Then Exit Sub
        If IsNt(DataFin) = True Then Exit Sub
        If IsNt(IsoValuta) = True Then Exit Sub

        'apertura tabella dati

        On Error GoTo errore

        Dim Stringasql As String

        ' The drop must come first because CREATE VIEW fails when the name is already taken.
        Stringasql = "drop view EstrazioneBilancioRpt "

        EseguiSqlComm(Stringasql)

        ' Escluso is reset on every call because it lives outside the method; without this, a True
        ' left by an earlier call would persist.
        Escluso = False
        If Check1 = 1 Then Escluso = True


        ' The view body is wrapped in a parenthesis that is closed only after the second GROUP BY.
        Stringasql = "Create view EstrazioneBilancioRpt as ("

        Stringasql = Stringasql & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Single quotes are doubled so the currency code stays one SQL string literal.
        Stringasql = Stringasql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use the default DateTime-to-string conversion, not StringaData, so these
        ' columns hold text as that conversion produces it.
        Stringasql = Stringasql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Stringasql = Stringasql & vbCrLf & "'" & DataFin & "' as Fine , "

        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Ordine, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.IdGruppi, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Natura, "
        Stringasql = Stringasql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Gruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Sottogruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' Saldo is the sum of DValuta minus AValuta per group, cast to decimal(18,2). For example,
        ' lines with D 100 A 30 and D 0 A 20 give 50.00.
        Stringasql = Stringasql & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "

        ' idprogettorendiconto is always selected and idsedecompetenza only when C_Sede is set.
        ' These must match the GROUP BY lists exactly, or the CREATE fails.
        Stringasql = Stringasql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Stringasql = Stringasql & vbCrLf & ", P.idsedecompetenza"

        ' These are constant literal columns that echo the active filters, so they need no place
        ' in the GROUP BY.
        If IsNt(C_Sede) = False Then Stringasql = Stringasql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If IsNt(C_Donor) = False Then Stringasql = Stringasql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If IsNt(C_Stato) = False Then Stringasql = Stringasql & vbCrLf & ", " & C_Stato & " as IdStato"
        If IsNt(Id_Area) = False Then Stringasql = Stringasql & vbCrLf & ", " & Id_Area & " as idAreaBil"

        Stringasql = Stringasql & vbCrLf & " FROM "
        ' The nested inner joins link OrdineBilancio to gruppicoge by macro and conti to
        ' gruppicoge by group. The LEFT JOIN keeps groups without a GruppiCogeRiclCee match, with
        ' a null Conto.
        Stringasql = Stringasql & vbCrLf & "        conti INNER JOIN"
        Stringasql = Stringasql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Stringasql = Stringasql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Stringasql = Stringasql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Stringasql = Stringasql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON  conti.IdConto =  P.IDConto "
        Stringasql = Stringasql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Stringasql = Stringasql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Stringasql = Stringasql & vbCrLf & " WHERE "
        ' The trailing "and" continues straight into the date condition that follows.
        Stringasql = Stringasql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        ' BETWEEN includes both ends, and StringaData supplies each date literal.
        Stringasql = Stringasql & vbCrLf & " P.DataTransazione Between "

        Stringasql = Stringasql & StringaData(DataIni)

        Stringasql = Stringasql & vbCrLf & " And "
        Stringasql = Stringasql & StringaData(DataFin)

        ' Site filter selection. With C_Stato set, the filter is SediBilAmm when Check7 = 0 and
        ' Escluso is false, otherwise SediBilSoloAmm. With only C_Sede set, for example C_Sede = 5
        ' with Check2 = 0, the result is "and ( P.idsedecompetenza= 5 Or P.idsedeamm= 5 )". With
        ' neither set, no site filter is added.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                ' StringaUtile is outside state: it is overwritten here and appended at once, so
                ' its earlier content does not matter.
                If IsNt(C_Stato) = False Then StringaUtile = SediBilAmm("P", C_Stato)
                Stringasql = Stringasql & vbCrLf & " and "
                Stringasql = Stringasql & vbCrLf & StringaUtile

            Else
                If IsNt(C_Stato) = False Then StringaUtile = SediBilSoloAmm("P", C_Stato)
                Stringasql = Stringasql & vbCrLf & " and "
                Stringasql = Stringasql & vbCrLf & StringaUtile
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso Or Check7 = 1 Then
                    Stringasql = Stringasql & vbCrLf & " and ("
                    Stringasql = Stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Stringasql = Stringasql & vbCrLf & "   )"
                Else

                    Stringasql = Stringasql & vbCrLf & " and ("
                    Stringasql = Stringasql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Stringasql = Stringasql & vbCrLf & "  Or "
                        Stringasql = Stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Stringasql = Stringasql & vbCrLf & "   )"
                End If
            End If
        End If

        ' ESoloLocoRifatta's result is appended as it stands, with no connector added here,
        ' whichever site branch ran.
        If Escluso = True Then Stringasql = Stringasql & ESoloLocoRifatta(C_Sede)

        ' The subquery matches on both NumeroTransazione and idsede, so all lines of a matching
        ' transaction are kept or dropped together. Check3 = 1 keeps transactions that have a line
        ' on the opening account. Otherwise, transactions that touch either closing account are
        ' excluded.
        If Check3 = 1 Then
            'se devo prendere in considerazione la cassa
            Stringasql = Stringasql & vbCrLf & " and ( EXISTS"

            Stringasql = Stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringasql = Stringasql & vbCrLf & "  WHERE"
            Stringasql = Stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringasql = Stringasql & vbCrLf & " and B.idsede =  P.idsede"
            Stringasql = Stringasql & vbCrLf & " and ("

            'clausola x importare la cassa
            'Se c'è il check devo fare documento di apertura con conto apertura
            'Altrimenti conto chiusura e chiusura provenienze ambe due
            'in ogni caso dovrebbe risponder solo uno e me ne dovrebbe dare uno solo

            Stringasql = Stringasql & vbCrLf & " b.idconto = " & Id_contoApertura()

            ' The three parentheses close, in order, the "and (" group, the "(SELECT" and the
            ' "EXISTS" wrapper.
            Stringasql = Stringasql & vbCrLf & " )))  "
        Else
            'se non devo prendere in considerazione la cassa
            Stringasql = Stringasql & vbCrLf & " and (NOT EXISTS"

            Stringasql = Stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringasql = Stringasql & vbCrLf & "  WHERE"
            Stringasql = Stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringasql = Stringasql & vbCrLf & " and B.idsede =  P.idsede"
            Stringasql = Stringasql & vbCrLf & " and ("


            Stringasql = Stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()

            Stringasql = Stringasql & vbCrLf & " or"

            Stringasql = Stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()

            Stringasql = Stringasql & vbCrLf & " )))  "

        End If


        ' The project filter compares idprogettorendiconto with C_Progetto inserted as a bare
        ' number.
        If IsNt(C_Progetto) = False Then
            Stringasql = Stringasql & vbCrLf & " and ("
            Stringasql = Stringasql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Stringasql = Stringasql & vbCrLf & "   )"
        End If

        ' Keeps only rows whose reporting project is listed in AreaBilProgetti under Id_Area.
        If IsNt(Id_Area) = False Then
            Stringasql = Stringasql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Stringasql = Stringasql & vbCrLf & " where IdAreaBil =" & Id_Area
            Stringasql = Stringasql & vbCrLf & " and  "
            Stringasql = Stringasql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Stringasql = Stringasql & vbCrLf & "  ) "


        End If

        ' LIKE lets C_Donor carry SQL wildcards; without them it behaves as an equality test. Only
        ' quotes are escaped.
        If IsNt(C_Donor) = False Then

            Stringasql = Stringasql & vbCrLf & " and ( EXISTS"

            Stringasql = Stringasql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "

            Stringasql = Stringasql & vbCrLf & "    WHERE"
            Stringasql = Stringasql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Stringasql = Stringasql & vbCrLf & "       and ("


            Stringasql = Stringasql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"

            Stringasql = Stringasql & vbCrLf & "   )))  "

        End If

        ' Every selected column that is neither aggregated nor a literal must appear here, so keep
        ' this list in step with the SELECT.
        Stringasql = Stringasql & vbCrLf & " GROUP BY "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Ordine, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.IdGruppi, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Natura, "
        Stringasql = Stringasql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Gruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Sottogruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.BudgetItem, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Dettagli "
        Stringasql = Stringasql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Stringasql = Stringasql & vbCrLf & ", P.idsedecompetenza"

        ' UNION requires the same column count and order as the first half, which is why each
        ' optional column uses the same IsNt test in both halves. UNION also discards rows
        ' identical across all columns.
        Stringasql = Stringasql & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "

        Stringasql = Stringasql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Stringasql = Stringasql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Stringasql = Stringasql & vbCrLf & "'" & DataFin & "' as Fine , "

        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Ordine, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.IdGruppi, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Natura, "
        Stringasql = Stringasql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Gruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Sottogruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        Stringasql = Stringasql & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        Stringasql = Stringasql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Stringasql = Stringasql & vbCrLf & ", P.idsedecompetenza"
        If IsNt(C_Sede) = False Then Stringasql = Stringasql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If IsNt(C_Donor) = False Then Stringasql = Stringasql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If IsNt(C_Stato) = False Then Stringasql = Stringasql & vbCrLf & ", " & C_Stato & " as IdStato"
        If IsNt(Id_Area) = False Then Stringasql = Stringasql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        Stringasql = Stringasql & vbCrLf & " FROM "
        Stringasql = Stringasql & vbCrLf & "        conti INNER JOIN"
        Stringasql = Stringasql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Stringasql = Stringasql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Stringasql = Stringasql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Stringasql = Stringasql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON  conti.IdConto =  P.IDConto "
        Stringasql = Stringasql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Stringasql = Stringasql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Stringasql = Stringasql & vbCrLf & " WHERE "
        ' This half covers the other idmastro values: 2, 3 and anything above 4.
        Stringasql = Stringasql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "


        Stringasql = Stringasql & vbCrLf & " ( P.DataTransazione BETWEEN "

        ' The start date depends on the years. If DataIni falls in a year before F_DataEsercizio's
        ' year, DataIni is used; in the same or a later year, F_DataEsercizio is used instead. The
        ' end stays DataFin.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            Stringasql = Stringasql & StringaData(DataIni)
        Else
            Stringasql = Stringasql & StringaData(F_DataEsercizio)

        End If

        Stringasql = Stringasql & vbCrLf & " AND "
        Stringasql = Stringasql & StringaData(DataFin)
        ' The closing parenthesis matches the one opened before BETWEEN.
        Stringasql = Stringasql & vbCrLf & " )"


        ' Repeats the first half's site selection unchanged, so both halves filter the same sites.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then StringaUtile = SediBilAmm("P", C_Stato)
                Stringasql = Stringasql & vbCrLf & " and "
                Stringasql = Stringasql & vbCrLf & StringaUtile

            Else
                If IsNt(C_Stato) = False Then StringaUtile = SediBilSoloAmm("P", C_Stato)
                Stringasql = Stringasql & vbCrLf & " and "
                Stringasql = Stringasql & vbCrLf & StringaUtile
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso Or Check7 = 1 Then
                    Stringasql = Stringasql & vbCrLf & " and ("
                    Stringasql = Stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Stringasql = Stringasql & vbCrLf & "   )"
                Else

                    Stringasql = Stringasql & vbCrLf & " and ("
                    Stringasql = Stringasql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Stringasql = Stringasql & vbCrLf & "  Or "
                        Stringasql = Stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Stringasql = Stringasql & vbCrLf & "   )"
                End If
            End If
        End If

        ' Applied after the site filter in the same way as in the first half.
        If Escluso = True Then Stringasql = Stringasql & ESoloLocoRifatta(C_Sede)

        ' Same cash rule as the first half, applied to this half's rows.
        If Check3 = 1 Then
            'se devo prendere in considerazione la cassa
            Stringasql = Stringasql & vbCrLf & " and ( EXISTS"

            Stringasql = Stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringasql = Stringasql & vbCrLf & "  WHERE"
            Stringasql = Stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringasql = Stringasql & vbCrLf & " and B.idsede =  P.idsede"
            Stringasql = Stringasql & vbCrLf & " and ("

            'clausola x importare la cassa
            'Se c'è il check devo fare documento di apertura con conto apertura
            'Altrimenti conto chiusura e chiusura provenienze ambe due
            'in ogni caso dovrebbe risponder solo uno e me ne dovrebbe dare uno solo

            Stringasql = Stringasql & vbCrLf & " b.idconto = " & Id_contoApertura()

            Stringasql = Stringasql & vbCrLf & " )))  "
        Else
            'se non devo prendere in considerazione la cassa
            Stringasql = Stringasql & vbCrLf & " and (NOT EXISTS"

            Stringasql = Stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringasql = Stringasql & vbCrLf & "  WHERE"
            Stringasql = Stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringasql = Stringasql & vbCrLf & " and B.idsede =  P.idsede"
            Stringasql = Stringasql & vbCrLf & " and ("


            Stringasql = Stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()

            Stringasql = Stringasql & vbCrLf & " or"

            Stringasql = Stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()

            Stringasql = Stringasql & vbCrLf & " )))  "

        End If
        ' Project, area and donor filters mirror the first half exactly.
        If IsNt(C_Progetto) = False Then
            Stringasql = Stringasql & vbCrLf & " and ("
            Stringasql = Stringasql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Stringasql = Stringasql & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            Stringasql = Stringasql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Stringasql = Stringasql & vbCrLf & " where IdAreaBil =" & Id_Area
            Stringasql = Stringasql & vbCrLf & " and  "
            Stringasql = Stringasql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Stringasql = Stringasql & vbCrLf & "  ) "


        End If
        If IsNt(C_Donor) = False Then

            Stringasql = Stringasql & vbCrLf & " and ( EXISTS"

            Stringasql = Stringasql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "

            Stringasql = Stringasql & vbCrLf & "    WHERE"
            Stringasql = Stringasql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Stringasql = Stringasql & vbCrLf & "       and ("


            Stringasql = Stringasql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"

            Stringasql = Stringasql & vbCrLf & "   )))  "

        End If

        ' Must match this half's SELECT list, including the conditional idsedecompetenza.
        Stringasql = Stringasql & vbCrLf & " GROUP BY "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Ordine, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.IdGruppi, "
        Stringasql = Stringasql & vbCrLf & " OrdineBilancio.Natura, "
        Stringasql = Stringasql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Gruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Sottogruppi, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.BudgetItem, "
        Stringasql = Stringasql & vbCrLf & " gruppicoge.Dettagli"
        Stringasql = Stringasql & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then Stringasql = Stringasql & vbCrLf & ", P.idsedecompetenza"

        ' Closes the parenthesis opened by "Create view ... as (".
        Stringasql = Stringasql & vbCrLf & " ) "

        'apertura tabella dati

        On Error GoTo errore

        ' Runs under the same handler as the drop. If the CREATE fails, the method ends without
        ' raising an error, and the view dropped earlier is not recreated.
        EseguiSqlComm(Stringasql)

        Exit Sub

errore:
        ' Continues with the statement after the one that failed, so the rest of the method still
        ' runs.
        Resume Next
    End Sub


End Module
