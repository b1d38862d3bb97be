' Builds three SQL Server views over a date range for one site, a coordinating site or a state,
' then calls CollegaTabelleLinked.RefreshLinks. StampaBilancioSede creates
' EstrazioneBilancioProgettoCompl from the ledger table named by NomeContabilità and
' EstrazioneBilancioProgettoSoloLoco from PN_loco. Each of these two views sums amounts per
' account group and currency under the same filters, and EstrazioneBilancioProgetto then joins
' them. The filters come from the parameters, the shared values C_Coord, Id_Area, C_Donor, C_Stato
' and Escluso, and the Check3 and Check7 check boxes. The DCCoord combo handlers set and clear
' C_Coord, which controls the coordinator filter on the next call.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The views are dropped and recreated in a fixed order: Compl, then SoloLoco, then the
	''' combined view. The combined view must come last because it selects from the other two by
	''' name.
	''' </summary>
	Public Sub StampaBilancioSede(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)

		Dim BilSede As String

		' Returns without touching the database when IsNt flags either date or the currency code.
		' C_Sede is not checked here, because an absent site falls back to the coordinator or
		' state filters below.
		If IsNt(DataIni) Then Exit Sub
		If IsNt(DataFin) Then Exit Sub
		If IsNt(IsoValuta) Then Exit Sub

		' Dropping the view fails when it does not exist yet, for example on a first run. Resume
		' Next lets the CREATE step go ahead anyway.
		On Error Resume Next

        BilSede = "drop view EstrazioneBilancioProgettoCompl "


        cn.Execute(BilSede)


        ' From here, failures jump to errori, which shows the message, saves the SQL text and
        ' resumes at the next statement. A failed CREATE therefore does not stop the later views
        ' from being attempted.
        On Error GoTo errori

        BilSede = "Create view EstrazioneBilancioProgettoCompl As ("
        BilSede = BilSede & vbCrLf & " Select "
        ' The currency code and both dates become constant text columns on every row. Single
        ' quotes are doubled so a code containing an apostrophe still yields a valid literal.
        ' These dates use the default Date-to-String conversion, while the WHERE clause formats
        ' them through StringaData.
        BilSede = BilSede & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        BilSede = BilSede & vbCrLf & "'" & DataIni & "' as Inizio , "
        BilSede = BilSede & vbCrLf & "'" & DataFin & "' as Fine , "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Ordine, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.IDMacro, "
        BilSede = BilSede & vbCrLf & " gruppicoge.IdGruppi, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Natura, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.Conto, "
        BilSede = BilSede & vbCrLf & " EGCR.Conto AS Mastro, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Gruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Sottogruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.budgetitem as contoreport, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Dettagli, "

        ' Valuta is deposits minus withdrawals in the transaction amount columns, and Saldo is the
        ' same from the euro columns. Both are summed per group and cast to two decimals. For
        ' example, euro deposits of 100.00 and 40.00 with a 30.00 withdrawal give a Saldo of
        ' 110.00.
        BilSede = BilSede & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
        BilSede = BilSede & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo "


        ' idvaluta is both selected and grouped on, so each currency gets its own row instead of
        ' amounts being added across currencies.
        BilSede = BilSede & vbCrLf & ",P.idvaluta"

        ' id_sede is a constant label: the site if given, else the coordinator, else 0. For
        ' example, with C_Sede absent and C_Coord 7, the text becomes ", 7 as id_sede".
        If Not IsNt(C_Sede) Then
            BilSede = BilSede & vbCrLf & ", " & C_Sede & " as id_sede"
        Else
            If Not IsNt(C_Coord) Then
                BilSede = BilSede & vbCrLf & ", " & C_Coord & " as id_sede"
            Else
                BilSede = BilSede & vbCrLf & ", 0 as id_sede"
            End If
        End If
        ' These columns appear only when the shared value is set, so the column list of this view
        ' changes between calls. The combined view below selects none of them.
        If Not IsNt(Id_Area) Then BilSede = BilSede & vbCrLf & ", " & Id_Area & " as idAreaBil"
        If Not IsNt(C_Donor) Then BilSede = BilSede & vbCrLf & ", " & "'" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then BilSede = BilSede & vbCrLf & ", " & C_Stato & " as IdStato"

        BilSede = BilSede & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        BilSede = BilSede & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"

        ' NomeContabilità is inserted as a table name with alias P, which every later filter
        ' refers to.
        BilSede = BilSede & vbCrLf & "         " & NomeContabilità & " AS P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        ' The left joins keep groups that have no reclassification row, leaving Conto and Mastro
        ' NULL. EGCR is a second copy of GruppiCogeRiclCee, looked up through IdGruppoC, and
        ' supplies Mastro.
        BilSede = BilSede & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        BilSede = BilSede & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        BilSede = BilSede & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        BilSede = BilSede & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"


        ' AreeGeografiche is joined only in the coordinator case, because only that filter refers
        ' to IdSedePrincipale. Being an inner join, it also drops rows whose administrative site
        ' has no AreeGeografiche row.
        If Not IsNt(C_Coord) Then
            BilSede = BilSede & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        BilSede = BilSede & vbCrLf & " WHERE "
        ' Only macro groups 1 through 4 are included.
        BilSede = BilSede & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        BilSede = BilSede & vbCrLf & "  and  "


        ' BETWEEN includes both bounds, so transactions dated on DataIni or DataFin are counted.
        BilSede = BilSede & vbCrLf & " P.DataTransazione Between "
        BilSede = BilSede & StringaData(DataIni)
        BilSede = BilSede & vbCrLf & " And "
        BilSede = BilSede & StringaData(DataFin)

        ' Only one site filter applies, in this order of precedence: C_Sede, then C_Coord, then
        ' C_Stato. With a site, a checked Check7 matches the administrative site; otherwise the
        ' competence site is matched. In this view, both Escluso branches produce the same
        ' condition.
        If Not IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                BilSede = BilSede & vbCrLf & " and  ("
                BilSede = BilSede & vbCrLf & " P.idsedeamm= " & C_Sede
                BilSede = BilSede & vbCrLf & "   )"
            Else
                If Escluso Then
                    BilSede = BilSede & vbCrLf & " and ("
                    BilSede = BilSede & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    BilSede = BilSede & vbCrLf & "   )"
                Else
                    BilSede = BilSede & vbCrLf & " and ("
                    BilSede = BilSede & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    BilSede = BilSede & vbCrLf & "   )"
                End If
            End If
        Else

            If Not IsNt(C_Coord) Then


                ' Keeps rows whose competence site is the coordinator, whose administrative site
                ' has the coordinator as its main site, or whose administrative site is the
                ' coordinator itself.
                BilSede = BilSede & vbCrLf & " and ("
                BilSede = BilSede & vbCrLf & " P.idsedecompetenza= " & C_Coord
                BilSede = BilSede & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                BilSede = BilSede & vbCrLf & "  Or "
                BilSede = BilSede & vbCrLf & " P.idsedeamm= " & C_Coord
                BilSede = BilSede & vbCrLf & "   )"


            Else

                ' The state filter applies only when neither a site nor a coordinator is set. Its
                ' clause text comes from StringheSedi with alias P. SediBilAmm is used when Check7
                ' is unchecked and Escluso is false, and SediBilSoloAmm in every other case.
                If Not IsNt(C_Stato) Then
                    If (Check7.CheckState() <> CheckState.Checked) And Not Escluso Then
                        If Not IsNt(C_Stato) Then
                            StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                            BilSede = BilSede & vbCrLf & " and "
                            BilSede = BilSede & vbCrLf & StringaUtile
                        End If
                    Else
                        StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                        BilSede = BilSede & vbCrLf & " and "
                        BilSede = BilSede & vbCrLf & StringaUtile
                    End If
                End If
            End If

        End If


        ' Only this view receives the ESoloLocoRifatta text. It is appended exactly as returned,
        ' with no connector added here.
        If Escluso Then
            BilSede = BilSede & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        ' Restricts rows to those whose reporting project is listed in AreaBilProgetti for the
        ' area.
        If Not IsNt(Id_Area) Then
            BilSede = BilSede & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            BilSede = BilSede & vbCrLf & " where IdAreaBil =" & Id_Area
            BilSede = BilSede & vbCrLf & " and  "
            BilSede = BilSede & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            BilSede = BilSede & vbCrLf & "  ) "
        End If

        ' With Check3 checked, only transactions that have a line on the opening account, under
        ' the same number and site, are kept. Unchecked, any transaction with a line on either
        ' closing account is excluded. The subquery tests the whole transaction, so all of its
        ' lines are kept or dropped together.
        If Check3.CheckState = CheckState.Checked Then
            BilSede = BilSede & vbCrLf & " and ( EXISTS"
            BilSede = BilSede & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            BilSede = BilSede & vbCrLf & "  WHERE"
            BilSede = BilSede & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            BilSede = BilSede & vbCrLf & " and B.idsede = P.idsede"
            BilSede = BilSede & vbCrLf & " and ("
            BilSede = BilSede & vbCrLf & " b.idconto = " & Id_contoApertura()
            BilSede = BilSede & vbCrLf & " )))  "
        Else
            BilSede = BilSede & vbCrLf & " and (NOT EXISTS"
            BilSede = BilSede & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            BilSede = BilSede & vbCrLf & "  WHERE"
            BilSede = BilSede & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            BilSede = BilSede & vbCrLf & " and B.idsede = P.idsede"
            BilSede = BilSede & vbCrLf & " and ("
            BilSede = BilSede & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            BilSede = BilSede & vbCrLf & " or"
            BilSede = BilSede & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            BilSede = BilSede & vbCrLf & " )))  "
        End If


        ' The list matches every non-aggregated, non-constant column selected above. A column
        ' added to the SELECT must also be added here, or the CREATE fails.
        BilSede = BilSede & vbCrLf & " GROUP BY "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Ordine, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.IDMacro, "
        BilSede = BilSede & vbCrLf & " gruppicoge.IdGruppi, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Natura, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.Conto, "
        BilSede = BilSede & vbCrLf & " EGCR.Conto, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Gruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Sottogruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.budgetitem, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Dettagli, "
        BilSede = BilSede & vbCrLf & " P.idvaluta"

        BilSede = BilSede & vbCrLf & " )"

        On Error GoTo errori

        cn.Execute(BilSede)

        'costruisce estrazione solo loco
        On Error Resume Next
        ' The local view has the same shape as Compl, but its amounts are renamed ValutaLoco and
        ' SaldoLoco so the combined view can select both sets side by side.
        BilSede = "drop view EstrazioneBilancioProgettoSoloLoco "


        cn.Execute(BilSede)


        On Error GoTo errori

        BilSede = "Create view EstrazioneBilancioProgettoSoloLoco as ("

        BilSede = BilSede & vbCrLf & " SELECT "
        BilSede = BilSede & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        BilSede = BilSede & vbCrLf & "'" & DataIni & "' as Inizio , "
        BilSede = BilSede & vbCrLf & "'" & DataFin & "' as Fine , "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Ordine, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.IDMacro, "
        BilSede = BilSede & vbCrLf & " gruppicoge.IdGruppi, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Natura, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.Conto, "
        BilSede = BilSede & vbCrLf & " EGCR.Conto AS Mastro, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Gruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Sottogruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.budgetitem as contoreport, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Dettagli, "

        BilSede = BilSede & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
        BilSede = BilSede & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As SaldoLoco "


        BilSede = BilSede & vbCrLf & ",P.idvaluta"

        If Not IsNt(C_Sede) Then
            BilSede = BilSede & vbCrLf & ", " & C_Sede & " as id_sede"
        Else
            If Not IsNt(C_Coord) Then
                BilSede = BilSede & vbCrLf & ", " & C_Coord & " as id_sede"
            Else
                BilSede = BilSede & vbCrLf & ", 0 as id_sede"
            End If
        End If
        If Not IsNt(Id_Area) Then BilSede = BilSede & vbCrLf & ", " & Id_Area & " as idAreaBil"
        If Not IsNt(C_Donor) Then BilSede = BilSede & vbCrLf & ", " & "'" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then BilSede = BilSede & vbCrLf & ", " & C_Stato & " as IdStato"

        BilSede = BilSede & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        BilSede = BilSede & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"

        ' This view reads PN_loco, but the Check3 subqueries further down still search
        ' NomeContabilità by transaction number and site.
        BilSede = BilSede & vbCrLf & "         PN_loco P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        BilSede = BilSede & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        BilSede = BilSede & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        BilSede = BilSede & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        BilSede = BilSede & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"


        If Not IsNt(C_Coord) Then
            BilSede = BilSede & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        BilSede = BilSede & vbCrLf & " WHERE "
        BilSede = BilSede & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        BilSede = BilSede & vbCrLf & "  and  "


        BilSede = BilSede & vbCrLf & " P.DataTransazione Between "
        BilSede = BilSede & StringaData(DataIni)
        BilSede = BilSede & vbCrLf & " And "
        BilSede = BilSede & StringaData(DataFin)


        If Not IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                BilSede = BilSede & vbCrLf & " and  ("
                BilSede = BilSede & vbCrLf & " P.idsedeamm= " & C_Sede
                BilSede = BilSede & vbCrLf & "   )"
            Else
                ' Unlike Compl, Escluso widens the filter here. Rows administered by the site are
                ' also kept when their competence site is above 1. For example, with C_Sede 5, a
                ' row with competence 3 and administration 5 is kept, but one with competence 1
                ' and administration 5 is not.
                If Escluso Then
                    BilSede = BilSede & vbCrLf & " and ("
                    BilSede = BilSede & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    BilSede = BilSede & vbCrLf & "  Or  (P.idsedecompetenza  > 1 And P.idsedeamm= " & C_Sede & ")"
                    BilSede = BilSede & vbCrLf & "   )"
                Else
                    BilSede = BilSede & vbCrLf & " and ("
                    BilSede = BilSede & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    BilSede = BilSede & vbCrLf & "   )"
                End If
            End If
        Else

            If Not IsNt(C_Coord) Then


                BilSede = BilSede & vbCrLf & " and ("
                BilSede = BilSede & vbCrLf & " P.idsedecompetenza= " & C_Coord
                BilSede = BilSede & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                BilSede = BilSede & vbCrLf & "  Or "
                BilSede = BilSede & vbCrLf & " P.idsedeamm= " & C_Coord
                BilSede = BilSede & vbCrLf & "   )"


            Else

                If Not IsNt(C_Stato) Then
                    If (Check7.CheckState() <> CheckState.Checked) And Not Escluso Then
                        If Not IsNt(C_Stato) Then
                            StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                            BilSede = BilSede & vbCrLf & " and "
                            BilSede = BilSede & vbCrLf & StringaUtile
                        End If
                    Else
                        StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                        BilSede = BilSede & vbCrLf & " and "
                        BilSede = BilSede & vbCrLf & StringaUtile
                    End If
                End If
            End If

        End If


        If Not IsNt(Id_Area) Then
            BilSede = BilSede & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            BilSede = BilSede & vbCrLf & " where IdAreaBil =" & Id_Area
            BilSede = BilSede & vbCrLf & " and  "
            BilSede = BilSede & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            BilSede = BilSede & vbCrLf & "  ) "
        End If

        If Check3.CheckState = CheckState.Checked Then
            BilSede = BilSede & vbCrLf & " and ( EXISTS"
            BilSede = BilSede & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            BilSede = BilSede & vbCrLf & "  WHERE"
            BilSede = BilSede & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            BilSede = BilSede & vbCrLf & " and B.idsede = P.idsede"
            BilSede = BilSede & vbCrLf & " and ("
            BilSede = BilSede & vbCrLf & " b.idconto = " & Id_contoApertura()
            BilSede = BilSede & vbCrLf & " )))  "
        Else
            BilSede = BilSede & vbCrLf & " and (NOT EXISTS"
            BilSede = BilSede & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            BilSede = BilSede & vbCrLf & "  WHERE"
            BilSede = BilSede & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            BilSede = BilSede & vbCrLf & " and B.idsede = P.idsede"
            BilSede = BilSede & vbCrLf & " and ("
            BilSede = BilSede & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            BilSede = BilSede & vbCrLf & " or"
            BilSede = BilSede & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            BilSede = BilSede & vbCrLf & " )))  "
        End If

        BilSede = BilSede & vbCrLf & " GROUP BY "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Ordine, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.IDMacro, "
        BilSede = BilSede & vbCrLf & " gruppicoge.IdGruppi, "
        BilSede = BilSede & vbCrLf & " OrdineBilancio.Natura, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        BilSede = BilSede & vbCrLf & " GruppiCogeRiclCee.Conto, "
        BilSede = BilSede & vbCrLf & " EGCR.Conto, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Gruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Sottogruppi, "
        BilSede = BilSede & vbCrLf & " gruppicoge.budgetitem, "
        BilSede = BilSede & vbCrLf & " gruppicoge.Dettagli, "

        BilSede = BilSede & vbCrLf & " P.idvaluta"

        BilSede = BilSede & vbCrLf & " )"
        On Error GoTo errori

        cn.Execute(BilSede)

        On Error Resume Next
        BilSede = "drop view EstrazioneBilancioProgetto "


        cn.Execute(BilSede)


        On Error GoTo errori


        ' Keeps every Compl row and adds the local amounts from the matching SoloLoco row, or 0
        ' when there is none. The join keys are Ordine, IDMacro, IdGruppi, contoreport and
        ' IdValuta. A NULL in any key never compares equal, so such rows always get 0 local
        ' amounts.
        BilSede = "Create view EstrazioneBilancioProgetto as ("
        BilSede = BilSede & vbCrLf & " SELECT "
        BilSede = BilSede & vbCrLf & " EstrazioneBilancioProgettoCompl.IsoValuta"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Inizio"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Fine"

        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Ordine"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.IDMacro"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppi"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Natura"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppoC "
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Conto "
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Mastro "
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Gruppi"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Sottogruppi"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.contoreport"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Dettagli"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Valuta"
        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Saldo"
        BilSede = BilSede & vbCrLf & " , case when EstrazioneBilancioProgettoSoloLoco.ValutaLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.ValutaLoco END AS ValutaLoco"
        BilSede = BilSede & vbCrLf & " , case when EstrazioneBilancioProgettoSoloLoco.SaldoLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.SaldoLoco END as SaldoLoco"


        BilSede = BilSede & vbCrLf & " ,EstrazioneBilancioProgettoCompl.IdValuta "

        BilSede = BilSede & vbCrLf & " , EstrazioneBilancioProgettoCompl.Id_sede"


        BilSede = BilSede & vbCrLf & " FROM  EstrazioneBilancioProgettoCompl LEFT  JOIN"

        BilSede = BilSede & vbCrLf & " EstrazioneBilancioProgettoSoloLoco ON EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine AND"
        BilSede = BilSede & vbCrLf & " EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro AND"
        BilSede = BilSede & vbCrLf & " EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi AND"
        BilSede = BilSede & vbCrLf & " EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport AND"
        BilSede = BilSede & vbCrLf & " EstrazioneBilancioProgettoCompl.IdValuta = EstrazioneBilancioProgettoSoloLoco.IdValuta"

        BilSede = BilSede & vbCrLf & " )"
        On Error GoTo errori

        cn.Execute(BilSede)

        ' Reached after all three statements have run. Errors along the way do not skip it,
        ' because errori resumes at the following statement.
        CollegaTabelleLinked.RefreshLinks()
        Exit Sub

' Shows the error, writes the failing SQL through SalvaInTxtComando, then continues with the
' statement after the one that failed.
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(BilSede)
        Resume Next
    End Sub

    ''' <summary>
    ''' The Enter key (character 13) is swallowed. When C_Progetto is set, DataSede is enabled and
    ''' given focus; otherwise the key has no effect.
    ''' </summary>
    Private Sub DCCoord_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCCoord.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Then
            eventArgs.Handled = True

            If Not IsNt(C_Progetto) Then
                DataSede.Enabled = True
                DataSede.Focus()
            End If

        End If


    End Sub

    ''' <summary>
    ''' The committed value is stored in C_Coord, which the next StampaBilancioSede call uses for
    ''' id_sede, the AreeGeografiche join and the coordinator filter. Nothing changes when no item
    ''' is selected.
    ''' </summary>
    Private Sub DCCoord_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCoord.SelectionChangeCommitted
        If DCCoord.SelectedValue Is Nothing Then Exit Sub
        C_Coord = DCCoord.SelectedValue
        DCCoord.Text = DCCoord.GetItemText(DCCoord.SelectedItem)
        DataSede.Focus()

    End Sub


    ''' <summary>
    ''' Selects all the text on entry so typing replaces it. Any error from the selection is
    ''' ignored.
    ''' </summary>
    Private Sub DCCoord_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCoord.Enter
        On Error Resume Next
        DCCoord.Select(0, Len(DCCoord.Text))
    End Sub

    ''' <summary>
    ''' Delete resets C_Coord to 0 and clears the displayed text. The list selection itself is left
    ''' as it was.
    ''' </summary>
    Private Sub DCCoord_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCCoord.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Coord = 0
            DCCoord.Text = ""
        End If

    End Sub

End Class
