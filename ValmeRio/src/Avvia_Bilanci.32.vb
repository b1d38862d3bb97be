' Builds two SQL query strings over the ledger table named in NomeContabilità, joined to
' gruppicoge and the GruppiCogeRiclCee reclassification table and grouped by reclassified account.
' StringaQueryDettOneriTutti totals local debit and credit amounts over the DataInizio–DataFine
' range for each transaction that touches the group in rrcd1's current row. StringaQueryCashIniTab
' totals the opening entries dated DataInizio for macro 3 groups whose code starts with C.IV. Both
' build their text in the sql variable declared outside these methods and also return it, so each
' call overwrites what the other left there. Both apply the same chain of filters from C_Sede,
' C_Coord, C_Stato, Escluso, C_Progetto, Id_Area and C_Donor, and the check boxes add columns and
' grouping.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a grouped SELECT of Incassi (sum of DareBLoco) and Pagamenti (sum of AvereBLoco) per
    ''' reclassified account. rrcd1 must sit on a row before the call, since its IdGruppo is read
    ''' into the text, and so are its site and project ids when Check5 or Check6 is checked.
    ''' DataInizio and DataFine must hold text that CDate can convert, otherwise CDate throws before
    ''' any SQL is returned.
    ''' </summary>
    Private Function StringaQueryDettOneriTutti() As String

        '''''''''''''''''''''''''''''''''''''' DETTAGLI ONERI ''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''' PER SEDE E PROGETTO '''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''' SECONDO PER MACROGRUPPI '''''''''''''''''''''''''''

        '' questa tabella mette in legami la coge (conti e transazioni) con la tabella uscite e sedi
        ' aggiunto nell'estrazione il conto dalla tabella ponte ricl cee
        sql = " SELECT     "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        ' Check8 adds the same three group columns here, in GROUP BY and in ORDER BY; the three
        ' Select Case blocks must stay alike, or the server rejects columns that are selected but
        ' not grouped.
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", G.IDGruppo "
                sql = sql & vbCrLf & ", G.BudgetItem "
                sql = sql & vbCrLf & ", G.Dettagli "
        End Select
        sql = sql & vbCrLf & ", SUM(P.DareBLoco) AS Incassi "
        sql = sql & vbCrLf & ", SUM(P.AvereBLoco) AS Pagamenti "
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        ' Groups link to the reclassification table on both the macro id and the group code; being
        ' an inner join, a group with no matching GruppiCogeRiclCee row drops out of the totals
        ' entirely.
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"

        ' The AreeGeografiche join is added whenever IsNt(C_Coord) is false, matching the
        ' coordinator branch below that reads IdSedePrincipale; as an inner join it also drops
        ' ledger rows whose IdSedeAmm has no area row, even when C_Sede takes precedence in the
        ' filter.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "


        ' BETWEEN includes both ends, so transactions dated exactly DataInizio or DataFine are
        ' counted.
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        Select Case Check5.CheckState
            Case CheckState.Checked
                ' Site and project ids come straight from rrcd1's current row and are concatenated
                ' without quotes, so they are compared as numeric values.
                sql = sql & vbCrLf & " and (P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and (P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & " and (P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
        End Select

        ' Keeps every line of any transaction (matched on NumeroTransazione and idsede) that has
        ' at least one line on rrcd1's IdGruppo. Example: a transaction with lines on groups 10
        ' and 25, with IdGruppo 10, contributes both lines, so group 25 shows up beside group 10
        ' in the totals.
        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede = P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "
        'a tutti gli effetti sede di rendicontazione (qui non serve neanche)
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        Else
            If Not IsNt(C_Stato) Then

                ' With Check7 unchecked and Escluso False the clause comes from SediBilAmm,
                ' otherwise from SediBilSoloAmm. Each returned clause is placed after ' and ', so
                ' it has to be a complete condition written against alias P.
                If Check7.CheckState = CheckState.Unchecked And Escluso = False Then

                    If Not IsNt(C_Stato) Then


                        StringaUtile = SediBilAmm("P", C_Stato)

                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & "" & StringaUtile

                    End If

                Else

                    If Not IsNt(C_Stato) Then


                        StringaUtile = SediBilSoloAmm("P", C_Stato)

                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & "" & StringaUtile

                    End If

                End If

            End If

        End If

        ' The ESoloLocoRifatta result is appended with no ' and ' or line break before it, so the
        ' fragment it returns must carry its own connector.
        If Escluso = True Then
            sql = sql & ESoloLocoRifatta(C_Sede)
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If


        ' Limits rows to projects listed for the area Id_Area in AreaBilProgetti; a ledger row
        ' whose project is not listed there is dropped.
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' Each single quote in C_Donor is doubled before quoting, e.g. Smith's Fund becomes
        ' 'Smith''s Fund'; because the test is LIKE, any % or _ in C_Donor acts as a wildcard.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  " & "progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like " & "'" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Drops whole transactions, not single lines, when any line of the transaction posts to
        ' either account returned by Id_contoChiusuraP or Id_contoChiusuraE, so the totals hold no
        ' transaction that carries a closing-account line.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", G.IDGruppo "
                sql = sql & vbCrLf & ", G.BudgetItem "
                sql = sql & vbCrLf & ", G.Dettagli "
        End Select
        ' Check5 and Check6 split the totals into one row per site pair and per project; in this
        ' query those columns are grouped and ordered but are not added to the select list.
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
        End Select
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", G.IDGruppo "
                sql = sql & vbCrLf & ", G.BudgetItem "
                sql = sql & vbCrLf & ", G.Dettagli "
        End Select
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
        End Select

        Return sql


    End Function

    ''' <summary>
    ''' Returns a grouped SELECT of euro, foreign-currency and local debit and credit sums for
    ''' entries dated exactly DataInizio, restricted to macro 3 groups with codes starting C.IV. It
    ''' reads only DataInizio, does not read rrcd1 and does not exclude closing accounts.
    ''' </summary>
    Private Function StringaQueryCashIniTab() As String

        '''''''''''''''''''''''''''''''''''''' DETTAGLI ONERI ''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''' PER SEDE E PROGETTO '''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''' secondo le competenze temporali '''''''''''''''''''

        '' questa tabella mette in legami la coge (conti e transazioni) con la tabella uscite e sedi
        ' aggiunto nell'estrazione il conto dalla tabella ponte ricl cee
        sql = " SELECT     "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", G.IDGruppo "
                sql = sql & vbCrLf & ", G.BudgetItem "
                sql = sql & vbCrLf & ", G.Dettagli "
        End Select
        ' Six sums in three pairs: euro, original currency (ImportoDepositi and ImportoPrelievi)
        ' and local; the Check5 and Check6 columns go into the select list too, matching GROUP BY
        ' and ORDER BY.
        sql = sql & vbCrLf & ", SUM(P.Eurodepositi) AS EuroIncassi "
        sql = sql & vbCrLf & ", SUM(P.Europrelievi) AS EuroPagamenti "
        sql = sql & vbCrLf & ", SUM(P.ImportoDepositi) AS ValutaIncassi "
        sql = sql & vbCrLf & ", SUM(P.ImportoPrelievi) AS ValutaPagamenti "
        sql = sql & vbCrLf & ", SUM(P.DareBLoco) AS Incassi "
        sql = sql & vbCrLf & ", SUM(P.AvereBLoco) AS Pagamenti "
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
        End Select
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"

        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "

        ' Equality rather than a range: only entries dated on DataInizio itself are counted.
        sql = sql & vbCrLf & " (P.DataTransazione = "
        sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " )"

        ' With Escluso True the pattern narrows to codes starting C.IV and ending in .2, e.g.
        ' C.IV.2 or C.IV.1.2, since % also matches an empty run; otherwise every code starting
        ' C.IV matches.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (G.IDMacro = 3) and (G.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (G.IDMacro = 3) and (G.idgruppi like 'C.IV%') "

        End If

        ' Keeps lines of transactions that carry a line on the account returned by
        ' Id_contoApertura, so only opening entries feed the balances.
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " )))  "

        'a tutti gli effetti sede di rendicontazione (qui non serve neanche)
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        Else
            If Not IsNt(C_Stato) Then

                ' Here only Check7 chooses between SediBilAmm and SediBilSoloAmm; Escluso does not
                ' enter the test.
                If Check7.CheckState = CheckState.Unchecked Then

                    If Not IsNt(C_Stato) Then

                        StringaUtile = SediBilAmm("P", C_Stato)

                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & "" & StringaUtile

                    End If

                Else

                    If Not IsNt(C_Stato) Then

                        StringaUtile = SediBilSoloAmm("P", C_Stato)

                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & "" & StringaUtile

                    End If

                End If

            End If

        End If

        ' Escluso acts twice in this query: it narrows the group pattern above and appends the
        ' ESoloLocoRifatta fragment here.
        If Escluso = True Then
            sql = sql & ESoloLocoRifatta(C_Sede)
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If


        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If


        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  " & "progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like " & "'" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", G.IDGruppo "
                sql = sql & vbCrLf & ", G.BudgetItem "
                sql = sql & vbCrLf & ", G.Dettagli "
        End Select
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
        End Select


        ' Drops groups whose local debit and credit net to zero, e.g. 500 and 500 is dropped while
        ' 500 and 200 stays; the euro and currency sums are not tested, so a row is kept or
        ' dropped on local amounts alone.
        sql = sql & vbCrLf & " HAVING  not SUM(P.DareBLoco) - SUM(P.AvereBLoco)=0 "


        sql = sql & vbCrLf & " Order BY "

        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        Select Case Check8.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", G.IDGruppo "
                sql = sql & vbCrLf & ", G.BudgetItem "
                sql = sql & vbCrLf & ", G.Dettagli "
        End Select
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
        End Select

        Return sql

    End Function
End Class
