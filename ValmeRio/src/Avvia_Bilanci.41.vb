' Rebuilds three SQL views that total ledger movements per account group for a date range under a
' currency label, then refreshes links. StampaBilancioMSCInValuta first drops and recreates
' EstrazioneBilancioProgettoCompl from the ledger table named by NomeContabilità, or from PN_Loco
' when Escluso is set. It then rebuilds EstrazioneBilancioProgettoSoloLoco from PN_Loco alone, and
' last EstrazioneBilancioProgetto, which left-joins the two. The SQL also draws on shared form
' state: C_Coord, C_Stato, Id_Area, C_Donor, Escluso, the Check7 and Check3 boxes, and the
' connection cn. The order matters because the last view selects from the first two, and
' NomeContabilità is reset to "Partitadoppia" once the views are built.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
#Disable Warning IDE1006 ' Naming Styles

#Enable Warning IDE1006 ' Naming Styles



    ''' <summary>
    ''' Each view is dropped and recreated rather than altered. Parameters and shared values are
    ''' concatenated straight into the SQL text, so C_Sede and the shared ids must format as plain
    ''' numbers. String values are quoted by doubling any single quotes.
    ''' </summary>
    Public Sub StampaBilancioMSCInValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)
        ' Returns without touching any view when the helper reports a missing start date, end date
        ' or currency. C_Sede is not checked here because an empty one selects the coordination,
        ' state or unfiltered branches below.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub
        If IsNothing.IsNt(IsoValuta) Then Exit Sub
        ' Errors are ignored only around the DROP, so a first run, when the view does not exist
        ' yet, does not reach handler b.
        On Error Resume Next

        Dim StrSql As String
        StrSql = "drop view EstrazioneBilancioProgettoCompl "
        cn.Execute(StrSql)


        ' From here a failure jumps to b, which shows the message and resumes at the next
        ' statement. A failed CREATE therefore leaves that view absent while the remaining steps
        ' still run.
        On Error GoTo b

        ' The CREATE text is built as one string. The closing parenthesis added after the GROUP BY
        ' ends the view body, so any further clause must be appended before it.
        StrSql = "Create view EstrazioneBilancioProgettoCompl as ("

        StrSql = StrSql & vbNewLine & " SELECT "
        ' The currency code becomes a constant column, with single quotes doubled so a value such
        ' as O'X stays inside the literal.
        StrSql = StrSql & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine hold the dates as text from VB's default Date-to-String conversion. This
        ' differs from the ModuliUniversali.StringaData form used for the same dates in the WHERE
        ' clause.
        StrSql = StrSql & vbNewLine & "'" & DataIni & "' as Inizio , "
        StrSql = StrSql & vbNewLine & "'" & DataFin & "' as Fine , "

        StrSql = StrSql & vbNewLine & " OrdineBilancio.Ordine, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.IDMacro, "
        StrSql = StrSql & vbNewLine & " gruppicoge.IdGruppi, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.Natura, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.IdGruppoC, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        StrSql = StrSql & vbNewLine & " EGCR.Conto as Mastro, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Gruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Sottogruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.category,  "
        StrSql = StrSql & vbNewLine & " gruppicoge.Number, "
        StrSql = StrSql & vbNewLine & " gruppicoge.budgetitem as contoreport, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Dettagli, "
        ' Valuta nets deposits against withdrawals in the ledger currency, Euro does the same for
        ' the euro amounts, and Saldo nets DareBLoco against AvereBLoco. For example, deposits of
        ' 100 and withdrawals of 30 in one group give Valuta 70. Each total is cast to two
        ' decimals.
        StrSql = StrSql & vbNewLine & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
        StrSql = StrSql & vbNewLine & " cast(Sum((Eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Euro, "
        StrSql = StrSql & vbNewLine & " cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As Saldo "
        ' id_sede is C_Sede when given, else C_Coord, else 0, so a report filtered only by state
        ' carries 0 here.
        If Not IsNothing.IsNt(C_Sede) Then
            StrSql = StrSql & vbNewLine & ", " & C_Sede & " as id_sede"
        Else
            If Not IsNothing.IsNt(C_Coord) Then StrSql = StrSql & vbNewLine & ", " & C_Coord & " as id_sede" Else StrSql = StrSql & vbNewLine & ", 0 as id_sede"
        End If
        ' idAreaBil, Donor and IdStato are emitted only when their shared values are set, so the
        ' column list of this view changes between calls.
        If Not IsNothing.IsNt(Id_Area) Then StrSql = StrSql & vbNewLine & ", " & Id_Area & " as idAreaBil"
        If Not IsNothing.IsNt(C_Donor) Then StrSql = StrSql & vbNewLine & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNothing.IsNt(C_Stato) Then StrSql = StrSql & vbNewLine & ", " & C_Stato & " as IdStato"

        StrSql = StrSql & vbNewLine & "         FROM  gruppicoge INNER JOIN"
        StrSql = StrSql & vbNewLine & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
        ' With Escluso set, the amounts come from PN_Loco, paired with the P.Loco = 1 condition
        ' added after the site filters. Otherwise they come from whichever table NomeContabilità
        ' names at the time of the call.
        If Escluso = True Then
            StrSql = StrSql & vbNewLine & "         PN_Loco P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        Else
            StrSql = StrSql & vbNewLine & "         " & NomeContabilità & " P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        End If
        ' The reclassification table is left-joined twice. The first join matches the group's own
        ' code; the second, aliased EGCR, matches its parent code IdGruppoC to fetch the Mastro
        ' name. Groups with no reclassification still appear, with nulls in these columns.
        StrSql = StrSql & vbNewLine & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StrSql = StrSql & vbNewLine & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StrSql = StrSql & vbNewLine & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        StrSql = StrSql & vbNewLine & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        ' AreeGeografiche is joined whenever C_Coord is set, even when C_Sede takes precedence in
        ' the WHERE clause. Because it is an inner join, it drops rows whose IdSedeAmm has no
        ' match in AreeGeografiche.
        If Not IsNothing.IsNt(C_Coord) Then
            StrSql = StrSql & vbNewLine & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        StrSql = StrSql & vbNewLine & " WHERE "
        ' Only groups with idmacro 1 through 4 are summed. The date bounds that follow are
        ' formatted by ModuliUniversali.StringaData, and Between includes both ends.
        StrSql = StrSql & vbNewLine & " (gruppicoge.idmacro between 1 and 4)   "
        StrSql = StrSql & vbNewLine & "  and  "
        StrSql = StrSql & vbNewLine & " P.DataTransazione Between "
        StrSql = StrSql & ModuliUniversali.StringaData(DataIni)
        StrSql = StrSql & vbNewLine & " And "
        StrSql = StrSql & ModuliUniversali.StringaData(DataFin)
        ' Site filtering has three tiers: a given C_Sede wins, then C_Coord, then C_Stato; with
        ' none set, no site condition is added. Example with C_Sede = 12: Check7 checked gives
        ' P.idsedeamm = 12. Otherwise, with Escluso set, either the competence or the
        ' administrative site may equal 12. The remaining case keeps only P.idsedecompetenza = 12.
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                StrSql = StrSql & vbNewLine & " and  ("
                StrSql = StrSql & vbNewLine & " P.idsedeamm= " & C_Sede
                StrSql = StrSql & vbNewLine & "   )"
            Else
                If Escluso = True Then
                    StrSql = StrSql & vbNewLine & " and ( P.idsedecompetenza= " & C_Sede & "  Or   P.idsedeamm= " & C_Sede & ") "
                Else
                    StrSql = StrSql & vbNewLine & " and ("
                    StrSql = StrSql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    StrSql = StrSql & vbNewLine & "   )"
                End If
            End If
        Else
            ' A coordination matches a row by its competence site, by the main site of its
            ' administrative area, or by its administrative site being equal to C_Coord.
            If Not IsNothing.IsNt(C_Coord) Then
                StrSql = StrSql & vbNewLine & " and ("
                StrSql = StrSql & vbNewLine & " P.idsedecompetenza= " & C_Coord
                StrSql = StrSql & vbNewLine & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StrSql = StrSql & vbNewLine & "  Or "
                StrSql = StrSql & vbNewLine & " P.idsedeamm= " & C_Coord
                StrSql = StrSql & vbNewLine & "   )"
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    ' The state-level fragment comes from StringheSedi, built for alias P.
                    ' SediBilAmm is used when Check7 is unchecked and Escluso is off;
                    ' SediBilSoloAmm is used in every other case. The fragment is also left in the
                    ' shared StringaUtile.
                    If Check7.CheckState <> CheckState.Checked And Escluso = False Then
                        If Not IsNothing.IsNt(C_Stato) Then
                            StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                            StrSql = StrSql & vbNewLine & " and "
                            StrSql = StrSql & vbNewLine & StringaUtile
                        End If
                    Else
                        StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                        StrSql = StrSql & vbNewLine & " and "
                        StrSql = StrSql & vbNewLine & StringaUtile
                    End If
                End If
            End If
        End If
        If Escluso = True Then StrSql = StrSql & vbNewLine & " AND (P.Loco = 1)"
        ' With an area set, a ledger row is kept only if its idprogettorendiconto is listed for
        ' that area in AreaBilProgetti.
        If Not IsNothing.IsNt(Id_Area) Then
            StrSql = StrSql & vbNewLine & " And exists ( Select idprogetto from AreaBilProgetti "
            StrSql = StrSql & vbNewLine & " where IdAreaBil =" & Id_Area
            StrSql = StrSql & vbNewLine & " And  "
            StrSql = StrSql & vbNewLine & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StrSql = StrSql & vbNewLine & "  ) "
        End If
        ' Check3 switches between two transaction-level tests, matched on NumeroTransazione and
        ' idsede against the NomeContabilità table even when Escluso reads from PN_Loco. When
        ' checked, only transactions with a line on the Id_contoApertura account are kept. When
        ' unchecked, any transaction with a line on the Id_contoChiusuraP or Id_contoChiusuraE
        ' account is dropped.
        If Check3.CheckState = CheckState.Checked Then
            StrSql = StrSql & vbNewLine & " And ( EXISTS"
            StrSql = StrSql & vbNewLine & " (Select idconto FROM  " & NomeContabilità & " As B  "
            StrSql = StrSql & vbNewLine & "  WHERE"
            StrSql = StrSql & vbNewLine & " B.NumeroTransazione = P.NumeroTransazione"
            StrSql = StrSql & vbNewLine & " And B.idsede = P.idsede"
            StrSql = StrSql & vbNewLine & " And ("
            StrSql = StrSql & vbNewLine & " b.idconto = " & Id_contoApertura()
            StrSql = StrSql & vbNewLine & " )))  "
        Else
            StrSql = StrSql & vbNewLine & " And (Not EXISTS"
            StrSql = StrSql & vbNewLine & " (Select idconto FROM  " & NomeContabilità & " As B  "
            StrSql = StrSql & vbNewLine & "  WHERE"
            StrSql = StrSql & vbNewLine & " B.NumeroTransazione = P.NumeroTransazione"
            StrSql = StrSql & vbNewLine & " And B.idsede = P.idsede"
            StrSql = StrSql & vbNewLine & " And ("
            StrSql = StrSql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            StrSql = StrSql & vbNewLine & " Or"
            StrSql = StrSql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            StrSql = StrSql & vbNewLine & " )))  "
        End If

        ' The grouping lists every non-aggregate column except the constant and optional ones,
        ' giving one row per combination of balance order, macro, group and reclassification
        ' names.
        StrSql = StrSql & vbNewLine & " GROUP BY "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.Ordine, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.IDMacro, "
        StrSql = StrSql & vbNewLine & " gruppicoge.IdGruppi, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.Natura, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.IdGruppoC, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        StrSql = StrSql & vbNewLine & " EGCR.Conto, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Gruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Sottogruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.category,  "
        StrSql = StrSql & vbNewLine & " gruppicoge.Number, "
        StrSql = StrSql & vbNewLine & " gruppicoge.budgetitem, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Dettagli"
        StrSql = StrSql & vbNewLine & " )"

        On Error GoTo b


        cn.Execute(StrSql)

        ' The second view repeats the first query, but names its sums with a Loco suffix so they
        ' give the local-only share of each group.
        On Error Resume Next

        StrSql = "drop view EstrazioneBilancioProgettoSoloLoco "
        cn.Execute(StrSql)


        On Error GoTo b

        StrSql = "Create view EstrazioneBilancioProgettoSoloLoco As ("
        StrSql = StrSql & vbNewLine & " Select "
        StrSql = StrSql & vbNewLine & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StrSql = StrSql & vbNewLine & "'" & DataIni & "' as Inizio , "
        StrSql = StrSql & vbNewLine & "'" & DataFin & "' as Fine , "

        StrSql = StrSql & vbNewLine & " OrdineBilancio.Ordine, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.IDMacro, "
        StrSql = StrSql & vbNewLine & " gruppicoge.IdGruppi, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.Natura, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.IdGruppoC, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        StrSql = StrSql & vbNewLine & " EGCR.Conto AS Mastro, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Gruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Sottogruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.category,  "
        StrSql = StrSql & vbNewLine & " gruppicoge.Number, "
        StrSql = StrSql & vbNewLine & " gruppicoge.budgetitem as contoreport, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Dettagli, "
        StrSql = StrSql & vbNewLine & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
        StrSql = StrSql & vbNewLine & " cast(Sum((Eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As EuroLoco, "
        StrSql = StrSql & vbNewLine & " cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoLoco "

        If Not IsNothing.IsNt(C_Sede) Then
            StrSql = StrSql & vbNewLine & ", " & C_Sede & " as id_sede"
        Else
            If Not IsNothing.IsNt(C_Coord) Then StrSql = StrSql & vbNewLine & ", " & C_Coord & " as id_sede" Else StrSql = StrSql & vbNewLine & ", 0 as id_sede"
        End If

        If Not IsNothing.IsNt(Id_Area) Then StrSql = StrSql & vbNewLine & ", " & Id_Area & " as idAreaBil"
        If Not IsNothing.IsNt(C_Donor) Then StrSql = StrSql & vbNewLine & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNothing.IsNt(C_Stato) Then StrSql = StrSql & vbNewLine & ", " & C_Stato & " as IdStato"

        StrSql = StrSql & vbNewLine & "         FROM  gruppicoge INNER JOIN"
        StrSql = StrSql & vbNewLine & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
        ' Unlike the first view, the source here is fixed to PN_Loco regardless of Escluso. The
        ' EXISTS tests further down still read NomeContabilità.
        StrSql = StrSql & vbNewLine & "         PN_Loco as  P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        StrSql = StrSql & vbNewLine & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StrSql = StrSql & vbNewLine & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StrSql = StrSql & vbNewLine & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        StrSql = StrSql & vbNewLine & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        If Not IsNothing.IsNt(C_Coord) Then
            StrSql = StrSql & vbNewLine & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        StrSql = StrSql & vbNewLine & " WHERE "
        StrSql = StrSql & vbNewLine & " (gruppicoge.idmacro between 1 and 4)   "
        StrSql = StrSql & vbNewLine & "  and  "
        StrSql = StrSql & vbNewLine & " P.DataTransazione Between "
        StrSql = StrSql & ModuliUniversali.StringaData(DataIni)
        StrSql = StrSql & vbNewLine & " And "
        StrSql = StrSql & ModuliUniversali.StringaData(DataFin)
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                StrSql = StrSql & vbNewLine & " and  ("
                StrSql = StrSql & vbNewLine & " P.idsedeamm= " & C_Sede
                StrSql = StrSql & vbNewLine & "   )"
            Else
                If Escluso = True Then
                    StrSql = StrSql & vbNewLine & " and  (P.idsedecompetenza= " & C_Sede & "   Or    P.idsedeamm= " & C_Sede & ")"
                Else
                    StrSql = StrSql & vbNewLine & " and ("
                    StrSql = StrSql & vbNewLine & " P.idsedecompetenza= " & C_Sede
                    StrSql = StrSql & vbNewLine & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                StrSql = StrSql & vbNewLine & " and ("
                StrSql = StrSql & vbNewLine & " P.idsedecompetenza= " & C_Coord
                StrSql = StrSql & vbNewLine & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StrSql = StrSql & vbNewLine & "  Or "
                StrSql = StrSql & vbNewLine & " P.idsedeamm= " & C_Coord
                StrSql = StrSql & vbNewLine & "   )"
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    If Check7.CheckState <> CheckState.Checked And Escluso = False Then
                        If Not IsNothing.IsNt(C_Stato) Then
                            StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                            StrSql = StrSql & vbNewLine & " and "
                            StrSql = StrSql & vbNewLine & StringaUtile
                        End If
                    Else
                        StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                        StrSql = StrSql & vbNewLine & " and "
                        StrSql = StrSql & vbNewLine & StringaUtile
                    End If
                End If
            End If
        End If
        ' Escluso still adds P.Loco = 1 here, keeping this view's rows aligned with the first
        ' view's filters when both read PN_Loco.
        If Escluso = True Then StrSql = StrSql & vbNewLine & " AND (P.Loco = 1)"
        If Not IsNothing.IsNt(Id_Area) Then
            StrSql = StrSql & vbNewLine & " And exists ( Select idprogetto from AreaBilProgetti "
            StrSql = StrSql & vbNewLine & " where IdAreaBil =" & Id_Area
            StrSql = StrSql & vbNewLine & " And  "
            StrSql = StrSql & vbNewLine & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StrSql = StrSql & vbNewLine & "  ) "
        End If
        If Check3.CheckState = CheckState.Checked Then
            StrSql = StrSql & vbNewLine & " And ( EXISTS"
            StrSql = StrSql & vbNewLine & " (Select idconto FROM  " & NomeContabilità & " As B  "
            StrSql = StrSql & vbNewLine & "  WHERE"
            StrSql = StrSql & vbNewLine & " B.NumeroTransazione = P.NumeroTransazione"
            StrSql = StrSql & vbNewLine & " And B.idsede = P.idsede"
            StrSql = StrSql & vbNewLine & " And ("
            StrSql = StrSql & vbNewLine & " b.idconto = " & Id_contoApertura()
            StrSql = StrSql & vbNewLine & " )))  "
        Else
            StrSql = StrSql & vbNewLine & " And (Not EXISTS"
            StrSql = StrSql & vbNewLine & " (Select idconto FROM  " & NomeContabilità & " As B  "
            StrSql = StrSql & vbNewLine & "  WHERE"
            StrSql = StrSql & vbNewLine & " B.NumeroTransazione = P.NumeroTransazione"
            StrSql = StrSql & vbNewLine & " And B.idsede = P.idsede"
            StrSql = StrSql & vbNewLine & " And ("
            StrSql = StrSql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            StrSql = StrSql & vbNewLine & " Or"
            StrSql = StrSql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            StrSql = StrSql & vbNewLine & " )))  "
        End If
        StrSql = StrSql & vbNewLine & " GROUP BY "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.Ordine, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.IDMacro, "
        StrSql = StrSql & vbNewLine & " gruppicoge.IdGruppi, "
        StrSql = StrSql & vbNewLine & " OrdineBilancio.Natura, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.IdGruppoC, "
        StrSql = StrSql & vbNewLine & " GruppiCogeRiclCee.Conto, "
        StrSql = StrSql & vbNewLine & " EGCR.Conto, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Gruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Sottogruppi, "
        StrSql = StrSql & vbNewLine & " gruppicoge.category,  "
        StrSql = StrSql & vbNewLine & " gruppicoge.Number, "
        StrSql = StrSql & vbNewLine & " gruppicoge.budgetitem, "
        StrSql = StrSql & vbNewLine & " gruppicoge.Dettagli"
        StrSql = StrSql & vbNewLine & " )"

        On Error GoTo b


        cn.Execute(StrSql)

        On Error Resume Next

        StrSql = "drop view EstrazioneBilancioProgetto "
        cn.Execute(StrSql)


        On Error GoTo b

        ' The final view keeps every row of the complete view and attaches the local sums when a
        ' local row matches on Ordine, IDMacro, IdGruppi and contoreport. Both earlier views must
        ' already exist for this CREATE to succeed.
        StrSql = "Create view EstrazioneBilancioProgetto As ("
        StrSql = StrSql & vbNewLine & " Select "
        StrSql = StrSql & vbNewLine & " EstrazioneBilancioProgettoCompl.IsoValuta"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Inizio"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Fine"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Ordine"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.IDMacro"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.IdGruppi"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Natura"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.IdGruppoC"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Conto "
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Mastro "
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Gruppi"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Sottogruppi"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.category"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Number"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.contoreport"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Dettagli"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Valuta"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Euro"
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Saldo"
        ' Rows with no local counterpart get 0 instead of null. For example, a group with complete
        ' Valuta 70 and no PN_Loco lines shows ValutaLoco 0.
        StrSql = StrSql & vbNewLine & " , Case When EstrazioneBilancioProgettoSoloLoco.ValutaLoco Is NULL Then 0 Else EstrazioneBilancioProgettoSoloLoco.ValutaLoco End As ValutaLoco"
        StrSql = StrSql & vbNewLine & " , Case When EstrazioneBilancioProgettoSoloLoco.EuroLoco Is NULL Then 0 Else EstrazioneBilancioProgettoSoloLoco.EuroLoco End As EuroLoco"
        StrSql = StrSql & vbNewLine & " , Case When EstrazioneBilancioProgettoSoloLoco.SaldoLoco Is NULL Then 0 Else EstrazioneBilancioProgettoSoloLoco.SaldoLoco End As SaldoLoco"
        ' Of the optional columns, only id_sede is carried into the final view; idAreaBil, Donor
        ' and IdStato stay in the first view.
        StrSql = StrSql & vbNewLine & " , EstrazioneBilancioProgettoCompl.Id_sede"

        StrSql = StrSql & vbNewLine & " FROM  EstrazioneBilancioProgettoCompl LEFT  JOIN"
        StrSql = StrSql & vbNewLine & " EstrazioneBilancioProgettoSoloLoco On EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine And"
        StrSql = StrSql & vbNewLine & " EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro And"
        StrSql = StrSql & vbNewLine & " EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi And"
        StrSql = StrSql & vbNewLine & " EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport "

        StrSql = StrSql & vbNewLine & " )"

        On Error GoTo b

        cn.Execute(StrSql)

        ' The table name is reset after the views are built, so a caller needing another ledger
        ' table must set NomeContabilità again before the next call. This line is reached even
        ' after a handled error, because b resumes.
        NomeContabilità = "Partitadoppia"

        Call RefreshLinks()
        ' Leaving here keeps the normal flow from falling into the handler label below.
        Exit Sub
' Shows the error text and continues at the statement after the one that failed, with no retry. A
' later CREATE that depends on a missing view raises a further message.
b:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Class
