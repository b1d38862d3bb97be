' Rebuilds three SQL views that hold a balance broken down by funder for one period and currency,
' then refreshes the linked tables. EstrazioneBilancioProgettoCompl and
' EstrazioneBilancioProgettoSoloLoco are each built from a two-branch UNION over the ledger table,
' filtered by site, coordination, state, area and opening/closing options taken from form
' checkboxes and shared module variables. EstrazioneBilancioDonor then left-joins the first view
' to the second on five grouping keys. The views must be created in this order because the last
' one reads the other two. Every failure after the initial drops jumps to a label that returns
' silently.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Gives no return value. Its only effects are on the database schema reached through cn and
    ''' the call to CollegaTabelleLinked.RefreshLinks. The caller's values arrive through the
    ''' parameters and through form-level or module-level state: C_Coord, C_Donor, C_Stato, Id_Area,
    ''' F_DataEsercizio, Check3 and Check7.
    ''' </summary>
    Sub StampaBilancioSedeDonorInValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)

        ' If either date or the currency code is missing, the sub returns before any drop, so the
        ' views from the previous run stay as they were.
        If IsNothing.IsNt(DataIni) = True Then Exit Sub
        If IsNothing.IsNt(DataFin) = True Then Exit Sub

        If IsNothing.IsNt(IsoValuta) = True Then Exit Sub

        'senza la creazione delle viste non funziona la stampa se 
        'non è una pagina "CONFERMA"

        On Error Resume Next

        ' Drops run under Resume Next because DROP VIEW fails when the view does not exist, for
        ' example on the first run. That failure is ignored so the CREATE below can go ahead.
        Dim sSql As String
        ' The Donor view is dropped together with Compl at the start, so both names are free
        ' before the new definitions are created further down.
        sSql = "drop view EstrazioneBilancioDonor "
        cn.Execute(sSql)

        sSql = "drop view EstrazioneBilancioProgettoCompl "
        cn.Execute(sSql)
        ' From here on, any runtime error jumps to TrattaErrore, which only exits. A failed CREATE
        ' leaves that view and every later view missing, and it skips RefreshLinks.
        On Error GoTo TrattaErrore

        '***********************
        sSql = "Create view EstrazioneBilancioProgettoCompl as ("
        ' First UNION branch of Compl. It covers the mastri with idmastro 1 or 4, and only for
        ' movements inside DataIni to DataFin.
        sSql = sSql + vbCrLf + " SELECT "
        ' Single quotes are doubled so the code stays one SQL string literal. For example, an
        ' input of A'B becomes 'A''B'.
        sSql = sSql + vbCrLf + "'" & IsoValuta.Replace("'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are text label columns built with VB's default Date-to-String
        ' conversion, so their format follows the current culture. Filtering never uses them; the
        ' WHERE clause uses ModuliUniversali.StringaData instead.
        sSql = sSql + vbCrLf + "'" & DataIni & "' as Inizio , "
        sSql = sSql + vbCrLf + "'" & DataFin & "' as Fine , "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem as contoreport, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        ' Both sums are rounded to two decimals. For example, deposits of 150.00 and withdrawals
        ' of 40.00 give Valuta 110.00. A row where either operand is NULL yields NULL, and SUM
        ' then skips that row.
        sSql = sSql + vbCrLf + " cast(Sum((Eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Valuta, "
        sSql = sSql + vbCrLf + " cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As Saldo "
        sSql = sSql + vbCrLf + ""
        sSql = sSql + vbCrLf + ",F.Finanziatore"

        ' id_sede is chosen in priority order: C_Sede if set, otherwise C_Coord, otherwise 0. For
        ' example, with C_Sede unset and C_Coord 7, the column becomes "7 as id_sede".
        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + ", " & C_Sede & " as id_sede"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                sSql = sSql + vbCrLf + ", " & C_Coord & " as id_sede"
            Else
                sSql = sSql + vbCrLf + ", 0 as id_sede"
            End If
        End If

        ' idAreaBil, Donor and IdStato are added only when set. The second UNION branch applies
        ' the same tests, so both SELECTs keep the same column count, and any change must be made
        ' in both. These columns are not carried into EstrazioneBilancioDonor.
        If IsNothing.IsNt(Id_Area) = False Then
            sSql = sSql + vbCrLf + ", " & Id_Area & " as idAreaBil"
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            sSql = sSql + vbCrLf + ", " & "'" & C_Donor.Replace("'", "''") & "'" & " as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            sSql = sSql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If

        sSql = sSql + vbCrLf + " FROM "

        ' This is a nested join. OrdineBilancio is first joined to gruppicoge, and that result is
        ' then joined to conti through the ON clause that follows.
        sSql = sSql + vbCrLf + "        conti INNER JOIN"
        sSql = sSql + vbCrLf + "        OrdineBilancio INNER JOIN"
        sSql = sSql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "


        sSql = sSql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        ' P is the ledger table whose name is held in VariabiliComuni.NomeContabilità. Every
        ' filter and the EXISTS subqueries refer to it through this alias.
        sSql = sSql + vbCrLf + "        INNER JOIN " & VariabiliComuni.NomeContabilità & "  P ON  conti.IdConto = P.IDConto "

        ' AreeGeografiche is joined only when C_Coord is set, because the coordination filter
        ' reads AreeGeografiche.IdSedePrincipale. As an inner join, it also drops ledger rows
        ' whose IdSedeAmm has no area row, even when C_Sede is the active filter.
        If IsNothing.IsNt(C_Coord) = False Then
            sSql = sSql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        ' The inner joins to progetti and finanziatore keep only movements whose reporting project
        ' has a funder. The F.Finanziatore column then splits each group per funder.
        sSql = sSql + vbCrLf + " INNER JOIN progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN finanziatore AS F ON PR.idFinanziatore = F.idFinanziatore       "


        sSql = sSql + vbCrLf + " WHERE "

        sSql = sSql + vbCrLf + " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        sSql = sSql + vbCrLf + " P.DataTransazione Between "
        sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataIni)
        sSql = sSql + vbCrLf + " And "
        sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataFin)


        ' The site filter follows the same priority as id_sede: C_Sede, then C_Coord, then the
        ' state test. Only one of these is applied.
        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + " and ("

            sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Sede
            sSql = sSql + vbCrLf + "   )"

        Else
            If IsNothing.IsNt(C_Coord) = False Then

                sSql = sSql + vbCrLf + " and ("
                sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Coord
                ' Under coordination, a row qualifies if its competence site, its administrative
                ' site, or the main site of its administrative site's area equals C_Coord.
                sSql = sSql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sSql = sSql + vbCrLf + "  Or "
                sSql = sSql + vbCrLf + " P.idsedeamm= " & C_Coord
                sSql = sSql + vbCrLf + "   )"

            Else

                ' The state filter applies only when no area is selected and C_Stato is set.
                ' SediBilAmm is used when Check7 is unchecked and Escluso is false; in every other
                ' case SediBilSoloAmm is used.
                If VariabiliComuni.Id_Area = 0 Then

                    If IsNothing.IsNt(C_Stato) = False Then
                        'qui, là ci sono impostazioni connesse all'escluso 

                        If Check7.CheckState <> CheckState.Checked And VariabiliComuni.Escluso = False Then
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        Else
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        End If

                    End If
                End If
            End If
        End If


        ' The fragment from ESoloLocoRifatta is appended with no line break or " and " of its own,
        ' so any connector must come from the returned text. In Compl it is added only when
        ' Escluso is true.
        If VariabiliComuni.Escluso = True Then

            sSql = sSql + StampaRicevuta.ESoloLocoRifatta(C_Sede)

        End If


        ' A non-zero area keeps only movements whose reporting project is listed for that area in
        ' AreaBilProgetti.
        If VariabiliComuni.Id_Area <> 0 Then
            sSql = sSql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sSql = sSql + vbCrLf + " where IdAreaBil =" & VariabiliComuni.Id_Area
            sSql = sSql + vbCrLf + " and  "
            sSql = sSql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sSql = sSql + vbCrLf + "  ) "
        End If

        ' With Check3 checked, only transactions that have a line on the opening account in the
        ' same transaction number and site are kept. With Check3 unchecked, transactions that have
        ' a line on either closing account are removed instead.
        If Check3.CheckState = CheckState.Checked Then
            sSql = sSql + vbCrLf + " and ( EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
            sSql = sSql + vbCrLf + " )))  "
        Else
            sSql = sSql + vbCrLf + " and (NOT EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
            sSql = sSql + vbCrLf + " or"
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
            sSql = sSql + vbCrLf + " )))  "
        End If

        ' The grouping uses the underlying budgetitem rather than its alias contoreport, and it
        ' includes the funder. Each output row is therefore one account group per funder.
        sSql = sSql + vbCrLf + " GROUP BY "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        sSql = sSql + vbCrLf + " F.Finanziatore"

        ' UNION, unlike UNION ALL, removes rows that are identical in every column. If one group
        ' key appears in both branches with equal sums, only one row survives.
        sSql = sSql + vbCrLf + " UNION  SELECT "
        sSql = sSql + vbCrLf + "'" & IsoValuta.Replace("'", "''") & "' as IsoValuta , "
        sSql = sSql + vbCrLf + "'" & DataIni & "' as Inizio , "
        sSql = sSql + vbCrLf + "'" & DataFin & "' as Fine , "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem as contoreport, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        sSql = sSql + vbCrLf + " cast(Sum((Eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Valuta, "
        sSql = sSql + vbCrLf + " cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As Saldo "
        sSql = sSql + vbCrLf + ""
        sSql = sSql + vbCrLf + ",F.Finanziatore"

        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + ", " & C_Sede & " as id_sede"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                sSql = sSql + vbCrLf + ", " & C_Coord & " as id_sede"
            Else
                sSql = sSql + vbCrLf + ", 0 as id_sede"
            End If
        End If

        If IsNothing.IsNt(Id_Area) = False Then
            sSql = sSql + vbCrLf + ", " & Id_Area & " as idAreaBil"
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            sSql = sSql + vbCrLf + ", " & "'" & C_Donor.Replace("'", "''") & "'" & " as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            sSql = sSql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If

        sSql = sSql + vbCrLf + " FROM "

        sSql = sSql + vbCrLf + "        conti INNER JOIN"
        sSql = sSql + vbCrLf + "        OrdineBilancio INNER JOIN"
        sSql = sSql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "


        sSql = sSql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        sSql = sSql + vbCrLf + "        INNER JOIN " & VariabiliComuni.NomeContabilità & "  P ON  conti.IdConto = P.IDConto "

        If IsNothing.IsNt(C_Coord) = False Then
            sSql = sSql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sSql = sSql + vbCrLf + " INNER JOIN progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN finanziatore AS F ON PR.idFinanziatore = F.idFinanziatore       "


        sSql = sSql + vbCrLf + " WHERE "

        ' Second branch of Compl. It takes every mastro except 1 and 4, including any mastro
        ' beyond 4, and uses a start date that can reach back to F_DataEsercizio.
        sSql = sSql + vbCrLf + " NOT (conti.idmastro = 1 or conti.idmastro = 4) and  "

        sSql = sSql + vbCrLf + " (P.DataTransazione BETWEEN "
        ' Start date for this branch. If DataIni falls in an earlier year than F_DataEsercizio,
        ' DataIni is used; otherwise F_DataEsercizio is used. For example, DataIni 2023-06-01 with
        ' F_DataEsercizio in 2024 starts at DataIni, while DataIni 2024-06-01 starts at
        ' F_DataEsercizio.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataIni)
        Else
            sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(F_DataEsercizio)
        End If
        sSql = sSql + vbCrLf + " AND "
        sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataFin)
        sSql = sSql + vbCrLf + " )"
        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + " and ("

            sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Sede
            sSql = sSql + vbCrLf + "   )"

        Else
            If IsNothing.IsNt(C_Coord) = False Then

                sSql = sSql + vbCrLf + " and ("
                sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Coord
                sSql = sSql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sSql = sSql + vbCrLf + "  Or "
                sSql = sSql + vbCrLf + " P.idsedeamm= " & C_Coord
                sSql = sSql + vbCrLf + "   )"

            Else

                If VariabiliComuni.Id_Area = 0 Then
                    If IsNothing.IsNt(C_Stato) = False Then
                        'qui, là ci sono impostazioni connesse all'escluso 

                        If Check7.CheckState <> CheckState.Checked And VariabiliComuni.Escluso = False Then
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        Else
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        End If

                    End If
                End If
            End If
        End If
        ' As in the first branch, the ESoloLocoRifatta fragment is added here only when Escluso is
        ' true, so both halves of Compl filter alike.
        If VariabiliComuni.Escluso = True Then

            sSql = sSql + StampaRicevuta.ESoloLocoRifatta(C_Sede)

        End If
        If VariabiliComuni.Id_Area <> 0 Then
            sSql = sSql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sSql = sSql + vbCrLf + " where IdAreaBil =" & VariabiliComuni.Id_Area
            sSql = sSql + vbCrLf + " and  "
            sSql = sSql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sSql = sSql + vbCrLf + "  ) "
        End If
        If Check3.CheckState = CheckState.Checked Then
            sSql = sSql + vbCrLf + " and ( EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
            sSql = sSql + vbCrLf + " )))  "
        Else
            sSql = sSql + vbCrLf + " and (NOT EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
            sSql = sSql + vbCrLf + " or"
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
            sSql = sSql + vbCrLf + " )))  "
        End If

        sSql = sSql + vbCrLf + " GROUP BY "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        sSql = sSql + vbCrLf + " F.Finanziatore"

        ' Closes the parenthesis opened after "Create view ... as", wrapping the whole UNION.
        sSql = sSql + vbCrLf + " )"
        '********************
        On Error GoTo TrattaErrore
        ' Creating Compl must succeed before SoloLoco is built. On error, control goes to
        ' TrattaErrore, and the SoloLoco and Donor views are not recreated.
        cn.Execute(sSql)

        'creata la viste per l'estrazione

        '********************
        On Error Resume Next
        ' Clears SoloLoco under Resume Next, for the same reason as the earlier drops.
        sSql = "drop view EstrazioneBilancioProgettoSoloLoco "
        cn.Execute(sSql)
        On Error GoTo TrattaErrore


        '***********************
        sSql = "Create view EstrazioneBilancioProgettoSoloLoco as ("
        ' SoloLoco repeats the Compl query with three differences: its sums are named ValutaLoco
        ' and SaldoLoco, ESoloLocoRifatta is always appended, and its second branch covers only
        ' idmastro 2 or 3.
        sSql = sSql + vbCrLf + " SELECT "
        sSql = sSql + vbCrLf + "'" & IsoValuta.Replace("'", "''") & "' as IsoValuta , "
        sSql = sSql + vbCrLf + "'" & DataIni & "' as Inizio , "
        sSql = sSql + vbCrLf + "'" & DataFin & "' as Fine , "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem as contoreport, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        ' The distinct sum names let EstrazioneBilancioDonor select these amounts next to Compl's
        ' Valuta and Saldo without a name clash.
        sSql = sSql + vbCrLf + " cast(Sum((Eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
        sSql = sSql + vbCrLf + " cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoLoco "
        sSql = sSql + vbCrLf + ""
        sSql = sSql + vbCrLf + ",F.Finanziatore"

        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + ", " & C_Sede & " as id_sede"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                sSql = sSql + vbCrLf + ", " & C_Coord & " as id_sede"
            Else
                sSql = sSql + vbCrLf + ", 0 as id_sede"
            End If
        End If

        If IsNothing.IsNt(Id_Area) = False Then
            sSql = sSql + vbCrLf + ", " & Id_Area & " as idAreaBil"
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            sSql = sSql + vbCrLf + ", " & "'" & C_Donor.Replace("'", "''") & "'" & " as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            sSql = sSql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If

        sSql = sSql + vbCrLf + " FROM "

        sSql = sSql + vbCrLf + "        conti INNER JOIN"
        sSql = sSql + vbCrLf + "        OrdineBilancio INNER JOIN"
        sSql = sSql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "


        sSql = sSql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        sSql = sSql + vbCrLf + "        INNER JOIN " & VariabiliComuni.NomeContabilità & "  P ON  conti.IdConto = P.IDConto "

        If IsNothing.IsNt(C_Coord) = False Then
            sSql = sSql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sSql = sSql + vbCrLf + " INNER JOIN progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN finanziatore AS F ON PR.idFinanziatore = F.idFinanziatore       "


        sSql = sSql + vbCrLf + " WHERE "

        sSql = sSql + vbCrLf + " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        sSql = sSql + vbCrLf + " P.DataTransazione Between "
        sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataIni)
        sSql = sSql + vbCrLf + " And "
        sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataFin)
        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + " and ("

            sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Sede
            sSql = sSql + vbCrLf + "   )"

        Else
            If IsNothing.IsNt(C_Coord) = False Then

                sSql = sSql + vbCrLf + " and ("
                sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Coord
                sSql = sSql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sSql = sSql + vbCrLf + "  Or "
                sSql = sSql + vbCrLf + " P.idsedeamm= " & C_Coord
                sSql = sSql + vbCrLf + "   )"
            Else

                If VariabiliComuni.Id_Area = 0 Then
                    If IsNothing.IsNt(C_Stato) = False Then
                        'qui, là ci sono impostazioni connesse all'escluso 

                        If Check7.CheckState <> CheckState.Checked And VariabiliComuni.Escluso = False Then
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        Else
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        End If

                    End If

                End If
            End If
        End If



        ' Unlike in Compl, this fragment is appended whatever the value of Escluso. This is what
        ' makes SoloLoco a narrower subset of the Compl rows.
        sSql = sSql + StampaRicevuta.ESoloLocoRifatta(C_Sede)

        If VariabiliComuni.Id_Area <> 0 Then
            sSql = sSql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sSql = sSql + vbCrLf + " where IdAreaBil =" & VariabiliComuni.Id_Area
            sSql = sSql + vbCrLf + " and  "
            sSql = sSql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sSql = sSql + vbCrLf + "  ) "
        End If

        If Check3.CheckState = CheckState.Checked Then
            sSql = sSql + vbCrLf + " and ( EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
            sSql = sSql + vbCrLf + " )))  "
        Else
            sSql = sSql + vbCrLf + " and (NOT EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
            sSql = sSql + vbCrLf + " or"
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
            sSql = sSql + vbCrLf + " )))  "
        End If

        sSql = sSql + vbCrLf + " GROUP BY "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        sSql = sSql + vbCrLf + " F.Finanziatore"

        sSql = sSql + vbCrLf + " UNION  SELECT "
        sSql = sSql + vbCrLf + "'" & IsoValuta.Replace("'", "''") & "' as IsoValuta , "
        sSql = sSql + vbCrLf + "'" & DataIni & "' as Inizio , "
        sSql = sSql + vbCrLf + "'" & DataFin & "' as Fine , "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem as contoreport, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        sSql = sSql + vbCrLf + " cast(Sum((Eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
        sSql = sSql + vbCrLf + " cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoLoco "
        sSql = sSql + vbCrLf + ""
        sSql = sSql + vbCrLf + ",F.Finanziatore"

        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + ", " & C_Sede & " as id_sede"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                sSql = sSql + vbCrLf + ", " & C_Coord & " as id_sede"
            Else
                sSql = sSql + vbCrLf + ", 0 as id_sede"
            End If
        End If

        If IsNothing.IsNt(Id_Area) = False Then
            sSql = sSql + vbCrLf + ", " & Id_Area & " as idAreaBil"
        End If

        If IsNothing.IsNt(C_Donor) = False Then
            sSql = sSql + vbCrLf + ", " & "'" & C_Donor.Replace("'", "''") & "'" & " as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            sSql = sSql + vbCrLf + ", " & C_Stato & " as IdStato"
        End If

        sSql = sSql + vbCrLf + " FROM "

        sSql = sSql + vbCrLf + "        conti INNER JOIN"
        sSql = sSql + vbCrLf + "        OrdineBilancio INNER JOIN"
        sSql = sSql + vbCrLf + "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "


        sSql = sSql + vbCrLf + "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        sSql = sSql + vbCrLf + "        INNER JOIN " & VariabiliComuni.NomeContabilità & "  P ON  conti.IdConto = P.IDConto "

        If IsNothing.IsNt(C_Coord) = False Then
            sSql = sSql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sSql = sSql + vbCrLf + " INNER JOIN progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN finanziatore AS F ON PR.idFinanziatore = F.idFinanziatore       "


        sSql = sSql + vbCrLf + " WHERE "

        ' Only idmastro 2 or 3 is included here, whereas Compl's matching branch takes everything
        ' except 1 and 4. Groups from any other mastro exist only in Compl and show zero local
        ' amounts in the Donor view.
        sSql = sSql + vbCrLf + " (conti.idmastro = 2 or conti.idmastro = 3) and  "

        sSql = sSql + vbCrLf + " (P.DataTransazione BETWEEN "
        If Year(DataIni) < Year(F_DataEsercizio) Then
            sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataIni)
        Else
            sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(F_DataEsercizio)
        End If
        sSql = sSql + vbCrLf + " AND "
        sSql = sSql + vbCrLf + "" + ModuliUniversali.StringaData(DataFin)
        sSql = sSql + vbCrLf + " )"
        If IsNothing.IsNt(C_Sede) = False Then
            sSql = sSql + vbCrLf + " and ("

            sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Sede
            sSql = sSql + vbCrLf + "   )"

        Else
            If IsNothing.IsNt(C_Coord) = False Then
                sSql = sSql + vbCrLf + " and ("
                sSql = sSql + vbCrLf + " P.idsedecompetenza= " & C_Coord
                sSql = sSql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sSql = sSql + vbCrLf + "  Or "
                sSql = sSql + vbCrLf + " P.idsedeamm= " & C_Coord
                sSql = sSql + vbCrLf + "   )"
            Else

                If VariabiliComuni.Id_Area = 0 Then
                    If IsNothing.IsNt(C_Stato) = False Then
                        'qui, là ci sono impostazioni connesse all'escluso 

                        If Check7.CheckState <> CheckState.Checked And VariabiliComuni.Escluso = False Then
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        Else
                            If IsNothing.IsNt(C_Stato) = False Then
                                StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                                sSql = sSql + vbCrLf + " and "
                                sSql = sSql + vbCrLf + StringaUtile
                            End If
                        End If

                    End If
                End If
            End If
        End If

        sSql = sSql + StampaRicevuta.ESoloLocoRifatta(C_Sede)

        If VariabiliComuni.Id_Area <> 0 Then
            sSql = sSql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sSql = sSql + vbCrLf + " where IdAreaBil =" & VariabiliComuni.Id_Area
            sSql = sSql + vbCrLf + " and  "
            sSql = sSql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sSql = sSql + vbCrLf + "  ) "
        End If

        If Check3.CheckState = CheckState.Checked Then
            sSql = sSql + vbCrLf + " and ( EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
            sSql = sSql + vbCrLf + " )))  "
        Else
            sSql = sSql + vbCrLf + " and (NOT EXISTS"
            sSql = sSql + vbCrLf + " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            sSql = sSql + vbCrLf + "  WHERE"
            sSql = sSql + vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sSql = sSql + vbCrLf + " and B.idsede = P.idsede"
            sSql = sSql + vbCrLf + " and ("
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
            sSql = sSql + vbCrLf + " or"
            sSql = sSql + vbCrLf + " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
            sSql = sSql + vbCrLf + " )))  "
        End If

        sSql = sSql + vbCrLf + " GROUP BY "
        sSql = sSql + vbCrLf + " OrdineBilancio.Ordine, "
        sSql = sSql + vbCrLf + " OrdineBilancio.IDMacro, "
        sSql = sSql + vbCrLf + " gruppicoge.IdGruppi, "
        sSql = sSql + vbCrLf + " OrdineBilancio.Natura, "
        sSql = sSql + vbCrLf + " gruppicoge.Gruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.Sottogruppi, "
        sSql = sSql + vbCrLf + " gruppicoge.budgetitem, "
        sSql = sSql + vbCrLf + " gruppicoge.Dettagli, "
        sSql = sSql + vbCrLf + " F.Finanziatore"

        sSql = sSql + vbCrLf + " )"

        On Error GoTo TrattaErrore
        ' SoloLoco must exist before the Donor view is created, because that view reads it.
        cn.Execute(sSql)

        On Error Resume Next
        ' Drops a view named EstrazioneBilancioProgetto, ignoring any failure. The Donor view
        ' created next was already dropped at the start.
        sSql = "drop view EstrazioneBilancioProgetto "
        cn.Execute(sSql)
        On Error GoTo TrattaErrore

        ' The Donor view keeps every Compl row and attaches the matching SoloLoco amounts. Its
        ' column list is fixed, so the optional columns of the two source views do not appear
        ' here.
        sSql = "Create view EstrazioneBilancioDonor as ("
        sSql = sSql + vbCrLf + " SELECT "

        sSql = sSql + vbCrLf + " EstrazioneBilancioProgettoCompl.IsoValuta"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Inizio"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Fine"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Finanziatore"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Ordine"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.IDMacro"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.IdGruppi"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Natura"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Gruppi"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Sottogruppi"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.contoreport"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Dettagli"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Valuta"
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Saldo"
        ' A Compl row with no matching SoloLoco row gets NULL from the LEFT JOIN, and the CASE
        ' turns that into 0. For example, Valuta 110.00 with no local match shows ValutaLoco 0.
        sSql = sSql + vbCrLf + " , case when EstrazioneBilancioProgettoSoloLoco.ValutaLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.ValutaLoco END AS ValutaLoco"
        sSql = sSql + vbCrLf + " , case when EstrazioneBilancioProgettoSoloLoco.SaldoLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.SaldoLoco END as SaldoLoco"
        ' Id_sede is taken from Compl, where it is the literal chosen from C_Sede, then C_Coord,
        ' then 0.
        sSql = sSql + vbCrLf + " , EstrazioneBilancioProgettoCompl.Id_sede"
        sSql = sSql + vbCrLf + " FROM  EstrazioneBilancioProgettoCompl LEFT  JOIN"
        ' The join uses only five of the grouping columns. A Compl row therefore pairs with every
        ' SoloLoco row sharing these values and is repeated once per match. A NULL in any key
        ' never equals anything, so such a row gets zeros.
        sSql = sSql + vbCrLf + " EstrazioneBilancioProgettoSoloLoco ON EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine AND"
        sSql = sSql + vbCrLf + " EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro AND"
        sSql = sSql + vbCrLf + " EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi AND"

        sSql = sSql + vbCrLf + " EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport AND"
        sSql = sSql + vbCrLf + " EstrazioneBilancioProgettoCompl.Finanziatore = EstrazioneBilancioProgettoSoloLoco.Finanziatore"
        sSql = sSql + vbCrLf + " )"
        '********************

        On Error GoTo TrattaErrore
        ' Creating the Donor view is the last schema change. Only when it succeeds does control
        ' reach RefreshLinks.
        cn.Execute(sSql)
        ' The linked tables are refreshed only after all three views have been recreated without
        ' error.
        CollegaTabelleLinked.RefreshLinks()

        Exit Sub
' Every error after the initial drops ends here. No message is shown, and any views already
' created in this run are left in place.
TrattaErrore:
        Exit Sub

    End Sub

End Class
