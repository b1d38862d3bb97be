' Drops and re-creates the database view EstrazioneBilancioRpt so that it holds account balances
' summed per ordering, group, project and site for one period. StampaBilancioPdC builds a single
' SQL string from two grouped SELECTs joined by UNION and runs it. The first SELECT covers
' accounts with idmastro 1 or 4 over exactly DataIni to DataFin. The second covers the other
' idmastro values and may start its range earlier, at F_DataEsercizio. The routine relies on
' Escluso, StringaUtile, Id_Area, NomeContabilità, F_DataEsercizio and cn, which are declared
' outside it and must be set before the call.
Imports System.Drawing.Printing


Partial Module GestioneBilanci

    ''' <summary>
    ''' The parameters are passed ByRef but never assigned here. Check1 = 1 sets Escluso. Check2 = 1
    ''' drops the idsedeamm alternative from the site filter. Check3 chooses between the
    ''' opening-entry and closing-entry filters. Check7 = 1 switches to the administrative-site
    ''' rules. Nothing is returned; callers read the result from the view.
    ''' </summary>
    Public Sub StampaBilancioPdC(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, _
                                 ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, _
                                 ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)


        ' When IsNt reports any of these three required values, the sub returns before dropping
        ' anything, so the previous view stays as it was.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub


        ' The handler also covers the drop below. On a first run, or after a failed create, the
        ' view does not exist and DROP VIEW raises an error, which the handler skips so the build
        ' can go on.
        On Error GoTo ControlloTerm
        Dim Condizione As String


        ' CREATE VIEW fails if the name already exists, so the drop has to run first.
        Condizione = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(Condizione)


        ' Escluso is not local. It is reset on every call and read again in both halves of the
        ' query.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        Condizione = "Create view EstrazioneBilancioRpt as ("

        ' TOP (100) PERCENT is allowed inside a view and, with no ORDER BY, does not limit the
        ' rows.
        Condizione = Condizione + vbCrLf + " SELECT  TOP (100) PERCENT "

        ' Each single quote is doubled so the currency code stays inside the SQL string literal.
        Condizione = Condizione + vbCrLf + "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        ' Here & turns the Date into text using the current culture. Inizio and Fine are therefore
        ' text columns whose format follows the machine settings, unlike the StringaData values
        ' used in the WHERE clause.
        Condizione = Condizione + vbCrLf + "'" & DataIni & "' as Inizio , "
        Condizione = Condizione + vbCrLf + "'" & DataFin & "' as Fine , "

        Condizione = Condizione + vbCrLf + " OrdineBilancio.Ordine, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.IDMacro, "

        Condizione = Condizione + vbCrLf + " gruppicoge.IdGruppi, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.Natura, "
        Condizione = Condizione + vbCrLf + "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Gruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Sottogruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.BudgetItem as Contoreport, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Dettagli as NomeConto, "
        ' Each group sums deposits minus withdrawals. For example, rows of 100/30 and 0/20 give 70
        ' - 20 = 50, stored as 50.00.
        Condizione = Condizione + vbCrLf + " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        Condizione = Condizione + vbCrLf + ", P.idprogettorendiconto"
        Condizione = Condizione + vbCrLf + ", P.idsedecompetenza"
        Condizione = Condizione + vbCrLf + ", P.idsedeamm"


        ' These optional columns are literals, so they need no GROUP BY entry. The second SELECT
        ' repeats the same tests in the same order, because UNION requires both halves to have the
        ' same column count. Change both halves together.
        If Not IsNt(C_Sede) Then

            Condizione = Condizione + vbCrLf + ", " & C_Sede & " as Id_Sede"

        End If

        If Not IsNt(C_Donor) Then


            Condizione = Condizione + vbCrLf + ", '" & Replace(C_Donor.ToString, "'", "''") & "' as Donor"

        End If

        If Not IsNt(C_Stato) Then


            Condizione = Condizione + vbCrLf + ", " & C_Stato & " as IdStato"

        End If

        If IsNt(Id_Area) = False Then

            Condizione = Condizione + vbCrLf + ", " & Id_Area & " as idAreaBil"

        End If

        Condizione = Condizione + vbCrLf + " FROM "

        Condizione = Condizione + vbCrLf + "        conti INNER JOIN"
        Condizione = Condizione + vbCrLf + "        OrdineBilancio INNER JOIN"
        Condizione = Condizione + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Condizione = Condizione + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        ' The ledger table name is inserted as text and aliased P. The EXISTS subqueries below
        ' read the same table again as B.
        Condizione = Condizione + vbCrLf + "        INNER JOIN " & NomeContabilità & " AS P " _
                     & " ON  conti.IdConto =  P.IDConto "
        ' This is a LEFT join, so a group with no matching reclassification row still appears,
        ' with Conto null.
        Condizione = Condizione + vbCrLf + "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Condizione = Condizione + vbCrLf + "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Condizione = Condizione + vbCrLf + " WHERE "

        ' The first half takes only idmastro 1 or 4 and uses exactly the requested period.
        Condizione = Condizione + vbCrLf + " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        ' BETWEEN includes both ends, so postings dated on DataIni or DataFin are counted.
        Condizione = Condizione + vbCrLf + " P.DataTransazione Between "
        Condizione = Condizione + StringaData(DataIni)

        Condizione = Condizione + vbCrLf + " And "
        Condizione = Condizione + StringaData(DataFin)


        ' A state takes precedence over a site. When C_Stato is set, the C_Sede tests below are
        ' skipped, and C_Sede only appears as the Id_Sede column.
        If Not IsNt(C_Stato) Then

            If Check7 = 0 And Escluso = False Then

                If Not IsNt(C_Stato) Then

                    ' SediBilAmm returns a ready-made condition on alias P. The plain variant is
                    ' used only when Check7 = 0 and the row is not Escluso; otherwise
                    ' SediBilSoloAmm is used.
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    Condizione = Condizione + vbCrLf + " and "
                    Condizione = Condizione + vbCrLf + StringaUtile

                End If


            Else

                If Not IsNt(C_Stato) Then

                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    Condizione = Condizione + vbCrLf + " and "
                    Condizione = Condizione + vbCrLf + StringaUtile

                End If

            End If

        Else

            ' With a site and no state, Escluso or Check7 = 1 match the administrative site only.
            ' Otherwise the competence site matches, together with the administrative site unless
            ' Check2 = 1.
            If Not IsNt(C_Sede) Then

                'Se escluso= se è escluso o se non è una ong 

                If Escluso = True Or Check7 = 1 Then

                    Condizione = Condizione + vbCrLf + " and ("

                    Condizione = Condizione + vbCrLf + " P.idsedeamm= " & C_Sede

                    Condizione = Condizione + vbCrLf + "   )"

                Else

                    Condizione = Condizione + vbCrLf + " and ("

                    Condizione = Condizione + vbCrLf + " P.idsedecompetenza= " & C_Sede

                    ' With Check2 = 1 the condition is just idsedecompetenza = site. Otherwise it
                    ' is (idsedecompetenza = site Or idsedeamm = site).
                    If Not Check2 = 1 Then

                        Condizione = Condizione + vbCrLf + "  Or "
                        Condizione = Condizione + vbCrLf + " P.idsedeamm= " & C_Sede

                    End If

                    Condizione = Condizione + vbCrLf + "   )"

                End If

            End If

        End If

        ' The fragment is appended with no " and " here, unlike the other filters, so the string
        ' returned must carry its own connector.
        If Escluso = True Then
            Condizione = Condizione & ESoloLocoRifatta(C_Sede)
        End If


        ' With Check3 = 1, a posting is kept only if some line of the same transaction (same
        ' NumeroTransazione and idsede) posts to the opening account.
        If Check3 = 1 Then


            Condizione = Condizione + vbCrLf + " and ( EXISTS"

            Condizione = Condizione + vbCrLf + " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Condizione = Condizione + vbCrLf + "  WHERE"
            Condizione = Condizione + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione + vbCrLf + " and B.idsede =  P.idsede"
            Condizione = Condizione + vbCrLf + " and ("
            Condizione = Condizione + vbCrLf + " b.idconto = " & Id_contoApertura()
            Condizione = Condizione + vbCrLf + " )))  "

        Else

            ' Otherwise, every transaction that has a line on either closing account is left out
            ' as a whole, together with all its other lines.
            Condizione = Condizione + vbCrLf + " and (NOT EXISTS"

            Condizione = Condizione + vbCrLf + " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Condizione = Condizione + vbCrLf + "  WHERE"
            Condizione = Condizione + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione + vbCrLf + " and B.idsede =  P.idsede"
            Condizione = Condizione + vbCrLf + " and ("
            Condizione = Condizione + vbCrLf + " b.idconto = " & Id_contoChiusuraP()
            Condizione = Condizione + vbCrLf + " or"
            Condizione = Condizione + vbCrLf + " b.idconto = " & Id_contoChiusuraE()
            Condizione = Condizione + vbCrLf + " )))  "


        End If

        ' The project id is written unquoted, as a number.
        If Not IsNt(C_Progetto) Then

            Condizione = Condizione + vbCrLf + " and ("
            Condizione = Condizione + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            Condizione = Condizione + vbCrLf + "   )"

        End If

        ' The area filter keeps only projects listed for that area in AreaBilProgetti, correlated
        ' on idprogettorendiconto.
        If IsNt(Id_Area) = False Then

            Condizione = Condizione + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            Condizione = Condizione + vbCrLf + " where IdAreaBil =" & Id_Area
            Condizione = Condizione + vbCrLf + " and  "
            Condizione = Condizione + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Condizione = Condizione + vbCrLf + "  ) "

        End If

        ' The donor filter keeps rows whose reporting project's funder name matches the donor
        ' text.
        If Not IsNt(C_Donor) Then


            Condizione = Condizione + vbCrLf + " and ( EXISTS"

            Condizione = Condizione + vbCrLf + "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Condizione = Condizione + vbCrLf + "    WHERE"
            Condizione = Condizione + vbCrLf + "       (PR.id=  P.idprogettorendiconto)"
            Condizione = Condizione + vbCrLf + "       and ("

            ' LIKE is used with the quote-doubled text. A value without % or _ behaves as an exact
            ' match, and wildcards in it widen the match.
            Condizione = Condizione + vbCrLf + "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"

            Condizione = Condizione + vbCrLf + "   )))  "

        End If

        ' Every non-aggregate column from the select list is repeated here except the literal
        ' columns. Adding a column above means adding it here too.
        Condizione = Condizione + vbCrLf + " GROUP BY "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.Ordine, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.IDMacro, "
        Condizione = Condizione + vbCrLf + " gruppicoge.IdGruppi, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.Natura, "
        Condizione = Condizione + vbCrLf + "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Gruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Sottogruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.BudgetItem, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Dettagli "
        Condizione = Condizione + vbCrLf + ", P.idprogettorendiconto"
        Condizione = Condizione + vbCrLf + ", P.idsedecompetenza"
        Condizione = Condizione + vbCrLf + ", P.idsedeamm"


        ' UNION, not UNION ALL, so any row that is identical in both halves appears only once in
        ' the view.
        Condizione = Condizione + vbCrLf + "  UNION SELECT  TOP (100) PERCENT  "

        Condizione = Condizione + vbCrLf + "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        Condizione = Condizione + vbCrLf + "'" & DataIni & "' as Inizio , "
        Condizione = Condizione + vbCrLf + "'" & DataFin & "' as Fine , "

        Condizione = Condizione + vbCrLf + " OrdineBilancio.Ordine, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.IDMacro, "

        Condizione = Condizione + vbCrLf + " gruppicoge.IdGruppi, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.Natura, "
        Condizione = Condizione + vbCrLf + "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Gruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Sottogruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.BudgetItem as Contoreport, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Dettagli as NomeConto, "
        Condizione = Condizione + vbCrLf + " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        Condizione = Condizione + vbCrLf + ", P.idprogettorendiconto"
        Condizione = Condizione + vbCrLf + ", P.idsedecompetenza"
        Condizione = Condizione + vbCrLf + ", P.idsedeamm"

        If Not IsNt(C_Sede) Then

            Condizione = Condizione + vbCrLf + ", " & C_Sede & " as Id_Sede"

        End If

        If Not IsNt(C_Donor) Then


            Condizione = Condizione + vbCrLf + ", '" & Replace(C_Donor.ToString, "'", "''") & "' as Donor"

        End If

        If Not IsNt(C_Stato) Then


            Condizione = Condizione + vbCrLf + ", " & C_Stato & " as IdStato"

        End If

        If IsNt(Id_Area) = False Then

            Condizione = Condizione + vbCrLf + ", " & Id_Area & " as idAreaBil"

        End If

        Condizione = Condizione + vbCrLf + " FROM "

        Condizione = Condizione + vbCrLf + "        conti INNER JOIN"
        Condizione = Condizione + vbCrLf + "        OrdineBilancio INNER JOIN"
        Condizione = Condizione + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Condizione = Condizione + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        Condizione = Condizione + vbCrLf + "        INNER JOIN " & NomeContabilità & " AS P " _
                     & " ON  conti.IdConto =  P.IDConto "

        Condizione = Condizione + vbCrLf + "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Condizione = Condizione + vbCrLf + "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Condizione = Condizione + vbCrLf + " WHERE "

        ' The second half takes idmastro 2, 3 and every value above 4, so between them the two
        ' halves cover mastro ids 1 to 4 and above without overlap.
        Condizione = Condizione + vbCrLf + " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Condizione = Condizione + vbCrLf + " ( P.DataTransazione BETWEEN "

        ' If DataIni falls in a year before the year of F_DataEsercizio, the range starts at
        ' DataIni. If both are in the same year, or DataIni is in a later year, it starts at
        ' F_DataEsercizio, even when DataIni is later in that year.
        If Year(DataIni) < Year(F_DataEsercizio) Then

            Condizione = Condizione + StringaData(DataIni)

        Else

            Condizione = Condizione & StringaData(F_DataEsercizio)

        End If

        Condizione = Condizione + vbCrLf + " AND " & StringaData(DataFin)
        Condizione = Condizione + vbCrLf + " )"

        ' This site and state logic repeats the first half's filters exactly, so both halves
        ' select from the same sites.
        If Not IsNt(C_Stato) Then


            If Check7 = 0 And Escluso = False Then

                If Not IsNt(C_Stato) Then

                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    Condizione = Condizione + vbCrLf + " and "
                    Condizione = Condizione + vbCrLf + StringaUtile


                End If

            Else

                If Not IsNt(C_Stato) Then

                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    Condizione = Condizione + vbCrLf + " and "
                    Condizione = Condizione + vbCrLf + StringaUtile


                End If

            End If

        Else

            If Not IsNt(C_Sede) Then

                'Se escluso= se è escluso o se non è una ong 

                If Escluso = True Or Check7 = 1 Then

                    Condizione = Condizione + vbCrLf + " and ("

                    Condizione = Condizione + vbCrLf + " P.idsedeamm= " & C_Sede

                    Condizione = Condizione + vbCrLf + "   )"

                Else

                    Condizione = Condizione + vbCrLf + " and ("

                    Condizione = Condizione + vbCrLf + " P.idsedecompetenza= " & C_Sede

                    If Not Check2 = 1 Then

                        Condizione = Condizione + vbCrLf + "  Or "
                        Condizione = Condizione + vbCrLf + " P.idsedeamm= " & C_Sede

                    End If

                    Condizione = Condizione + vbCrLf + "   )"

                End If

            End If

        End If

        ' This is the same Escluso fragment, appended here so the second half is limited in the
        ' same way as the first.
        If Escluso = True Then
            Condizione = Condizione & ESoloLocoRifatta(C_Sede)
        End If

        ' The opening and closing transaction tests are repeated with the same correlation on
        ' NumeroTransazione and idsede.
        If Check3 = 1 Then

            Condizione = Condizione + vbCrLf + " and ( EXISTS"

            Condizione = Condizione + vbCrLf + " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Condizione = Condizione + vbCrLf + "  WHERE"
            Condizione = Condizione + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione + vbCrLf + " and B.idsede =  P.idsede"
            Condizione = Condizione + vbCrLf + " and ("
            Condizione = Condizione + vbCrLf + " b.idconto = " & Id_contoApertura()
            Condizione = Condizione + vbCrLf + " )))  "

        Else

            Condizione = Condizione + vbCrLf + " and (NOT EXISTS"

            Condizione = Condizione + vbCrLf + " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Condizione = Condizione + vbCrLf + "  WHERE"
            Condizione = Condizione + vbCrLf + " B.NumeroTransazione =  P.NumeroTransazione"
            Condizione = Condizione + vbCrLf + " and B.idsede =  P.idsede"
            Condizione = Condizione + vbCrLf + " and ("
            Condizione = Condizione + vbCrLf + " b.idconto = " & Id_contoChiusuraP()
            Condizione = Condizione + vbCrLf + " or"
            Condizione = Condizione + vbCrLf + " b.idconto = " & Id_contoChiusuraE()
            Condizione = Condizione + vbCrLf + " )))  "

        End If

        ' The project, area and donor filters below mirror the first half, so the two halves
        ' differ only in mastro ids and date range.
        If Not IsNt(C_Progetto) Then

            Condizione = Condizione + vbCrLf + " and ("
            Condizione = Condizione + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            Condizione = Condizione + vbCrLf + "   )"

        End If

        If IsNt(Id_Area) = False Then

            Condizione = Condizione + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            Condizione = Condizione + vbCrLf + " where IdAreaBil =" & Id_Area
            Condizione = Condizione + vbCrLf + " and  "
            Condizione = Condizione + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Condizione = Condizione + vbCrLf + "  ) "

        End If

        If Not IsNt(C_Donor) Then


            Condizione = Condizione + vbCrLf + " and ( EXISTS"

            Condizione = Condizione + vbCrLf + "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Condizione = Condizione + vbCrLf + "    WHERE"
            Condizione = Condizione + vbCrLf + "       (PR.id=  P.idprogettorendiconto)"
            Condizione = Condizione + vbCrLf + "       and ("

            Condizione = Condizione + vbCrLf + "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"

            Condizione = Condizione + vbCrLf + "   )))  "

        End If

        ' The second GROUP BY must list the same columns as the first, or the two halves would no
        ' longer line up under UNION.
        Condizione = Condizione + vbCrLf + " GROUP BY "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.Ordine, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.IDMacro, "
        Condizione = Condizione + vbCrLf + " gruppicoge.IdGruppi, "
        Condizione = Condizione + vbCrLf + " OrdineBilancio.Natura, "
        Condizione = Condizione + vbCrLf + "  GruppiCogeRiclCee.Conto, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Gruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Sottogruppi, "
        Condizione = Condizione + vbCrLf + " gruppicoge.BudgetItem, "
        Condizione = Condizione + vbCrLf + " gruppicoge.Dettagli"
        Condizione = Condizione + vbCrLf + ", P.idprogettorendiconto"
        Condizione = Condizione + vbCrLf + ", P.idsedecompetenza"
        Condizione = Condizione + vbCrLf + ", P.idsedeamm"

        ' Closes the parenthesis opened right after "as" in the Create view header.
        Condizione = Condizione + vbCrLf + " ) "

        ' From here on, errors are no longer caught. A failure while creating the view reaches the
        ' caller instead of being skipped.
        On Error GoTo 0

        ' The whole statement runs in one call on cn. The view stays in the database until the
        ' next call drops it.
        cn.Execute(Condizione)
        Exit Sub

' Resume Next continues after the failing statement, and no error before the create is passed back to the caller.
ControlloTerm:

        Resume Next


    End Sub
End Module
