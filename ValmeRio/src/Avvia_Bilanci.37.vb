' Builds, for one period and currency code, a chain of three database views that sum ledger
' amounts per account group. StampaBilancioSedeInValutaNew drops and recreates
' EstrazioneBilancioProgettoCompl from the ledger table named by NomeContabilità. It then does the
' same for EstrazioneBilancioProgettoSoloLoco from PN_loco, and last for
' EstrazioneBilancioProgetto, which left-joins the second onto the first, so that view must be
' created after the other two. Filters come from the arguments and from class state: C_Coord,
' Id_Area, C_Donor, C_Stato, Escluso, Check3 and Check7. A failing statement is shown, its SQL is
' passed to SalvaInTxtComando and the build carries on; RefreshLinks runs at the end.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing: its output is the three views left on cn. DataIni and DataFin bound the
    ''' transaction dates and are also copied into text columns. C_Sede, when set, selects one site
    ''' and takes precedence over C_Coord both for filtering and for the id_sede column.
    ''' </summary>
    Public Sub StampaBilancioSedeInValutaNew(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)
        Dim QuerySQL As String
        ' Leaves before touching the database when either date or the currency code is judged
        ' empty by IsNothing.IsNt, so the views keep whatever they held before.
        If IsNothing.IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNothing.IsNt(DataFin) Then
            Exit Sub
        End If
        If IsNothing.IsNt(IsoValuta) Then
            Exit Sub
        End If
        ' Dropping a view that does not exist raises an error; Resume Next lets a first run, or a
        ' run after a failed Create, go on to the Create below.
        On Error Resume Next
        QuerySQL = "drop view EstrazioneBilancioProgettoCompl "
        cn.Execute(QuerySQL)
        ' From here an error jumps to errore_tabella, which logs the statement and resumes at the
        ' next line.
        On Error GoTo errore_tabella

        QuerySQL = "Create view EstrazioneBilancioProgettoCompl as ("

        QuerySQL = QuerySQL & vbCrLf & " SELECT "

        ' Single quotes in the currency code are doubled so the value stays one SQL string
        ' literal, e.g. O'X becomes 'O''X'.
        QuerySQL = QuerySQL & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        ' Inizio and Fine use VB's default Date-to-String conversion, so their text follows the
        ' machine's culture. They are only labels; the WHERE clause filters with StringaData
        ' instead.
        QuerySQL = QuerySQL & vbCrLf & "'" & DataIni & "' as Inizio , "

        QuerySQL = QuerySQL & vbCrLf & "'" & DataFin & "' as Fine , "

        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Ordine, "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.IDMacro, "

        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.IdGruppi, "

        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Natura, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Gruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Sottogruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.budgetitem as contoreport, "

        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Dettagli, "

        ' Valuta sums deposits minus withdrawals and Saldo sums DareBLoco minus AvereBLoco per
        ' group, both cast to two decimals; e.g. rows with deposits 100 and 20 and a withdrawal of
        ' 30 give Valuta 90.
        QuerySQL = QuerySQL & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
        QuerySQL = QuerySQL & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "


        ' P.idvaluta is selected and grouped, so each currency posted gets its own row; the
        ' IsoValuta argument only labels the rows and does not filter them.
        QuerySQL = QuerySQL & vbCrLf & ",P.idvaluta"

        ' id_sede is a constant: C_Sede if set, else C_Coord, else 0. Being constant, it needs no
        ' place in GROUP BY.
        If IsNothing.IsNt(C_Sede) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", " & C_Sede & " as id_sede"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                QuerySQL = QuerySQL & vbCrLf & ", " & C_Coord & " as id_sede"
            Else
                QuerySQL = QuerySQL & vbCrLf & ", 0 as id_sede"
            End If
        End If
        ' idAreaBil, Donor and IdStato are added only when the matching field is set, so this
        ' view's column list varies between runs; the final view does not select them.
        If IsNothing.IsNt(Id_Area) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        If IsNothing.IsNt(C_Donor) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' IdGruppoC comes through a LEFT OUTER JOIN, so it is NULL for groups with no
        ' reclassification row. Because it is also grouped, a group matched by several
        ' reclassification rows yields one row per IdGruppoC.
        QuerySQL = QuerySQL & vbCrLf & "         ,GruppiCogeRiclCee.IdGruppoC"
        QuerySQL = QuerySQL & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        QuerySQL = QuerySQL & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"

        ' NomeContabilità is pasted in as a table name with alias P; every P column below refers
        ' to it.
        QuerySQL = QuerySQL & vbCrLf & "        " & NomeContabilità & " as  P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"

        QuerySQL = QuerySQL & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"

        QuerySQL = QuerySQL & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' This join serves only the coordination filter further down. Being an INNER JOIN, it also
        ' drops ledger rows whose IdSedeAmm has no AreeGeografiche entry.
        If IsNothing.IsNt(C_Coord) = False Then
            QuerySQL = QuerySQL & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        QuerySQL = QuerySQL & vbCrLf & " WHERE "
        ' Only macro groups 1 to 4 are summed; other IDMacro values never reach the views.
        QuerySQL = QuerySQL & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        QuerySQL = QuerySQL & vbCrLf & "  and  "
        ' Between includes both bounds, each formatted by StringaData.
        QuerySQL = QuerySQL & vbCrLf & " P.DataTransazione Between "
        QuerySQL = QuerySQL & StringaData(DataIni)
        QuerySQL = QuerySQL & vbCrLf & " And "
        QuerySQL = QuerySQL & StringaData(DataFin)
        ' Site filter, in priority order: one site (C_Sede), then a coordination (C_Coord), then a
        ' country (C_Stato). With none of them set, no site condition is added and every site is
        ' summed.
        If IsNothing.IsNt(C_Sede) = False Then
            ' With Check7 ticked, a single site is matched only on its administrative site.
            ' Otherwise Escluso widens the match to the competence site or the administrative
            ' site, and the default is the competence site only.
            If Check7.CheckState = CheckState.Checked Then
                QuerySQL = QuerySQL & vbCrLf & " and  ("
                QuerySQL = QuerySQL & vbCrLf & " P.idsedeamm= " & C_Sede
                QuerySQL = QuerySQL & vbCrLf & "   )"
            Else
                If Escluso Then
                    QuerySQL = QuerySQL & vbCrLf & " and ( P.idsedecompetenza= " & C_Sede & " OR  P.idsedeamm= " & C_Sede & ")"
                Else
                    QuerySQL = QuerySQL & vbCrLf & " and ("
                    QuerySQL = QuerySQL & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    QuerySQL = QuerySQL & vbCrLf & "   )"
                End If
            End If
        Else
            ' A coordination takes rows whose competence or administrative site is the
            ' coordination itself, or whose administrative site's area has it as IdSedePrincipale.
            If IsNothing.IsNt(C_Coord) = False Then
                QuerySQL = QuerySQL & vbCrLf & " and ("
                QuerySQL = QuerySQL & vbCrLf & " P.idsedecompetenza= " & C_Coord
                QuerySQL = QuerySQL & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                QuerySQL = QuerySQL & vbCrLf & " " & " Or "
                QuerySQL = QuerySQL & vbCrLf & " P.idsedeamm= " & C_Coord
                QuerySQL = QuerySQL & vbCrLf & "   )"
            Else
                ' The country condition text comes from StringheSedi: SediBilAmm when Check7 is
                ' unticked and Escluso is off, and SediBilSoloAmm in every other case. The inner
                ' IsNt tests repeat the outer one.
                If IsNothing.IsNt(C_Stato) = False Then
                    If Check7.CheckState <> CheckState.Checked And Escluso = False Then
                        If IsNothing.IsNt(C_Stato) = False Then
                            StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                            QuerySQL = QuerySQL & vbCrLf & " and "
                            QuerySQL = QuerySQL & vbCrLf & StringaUtile
                        End If

                    Else
                        If IsNothing.IsNt(C_Stato) = False Then
                            StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                            QuerySQL = QuerySQL & vbCrLf & " and "
                            QuerySQL = QuerySQL & vbCrLf & StringaUtile
                        End If
                    End If
                End If
            End If
        End If
        ' Only this first view gets the condition from StampaRicevuta.ESoloLocoRifatta. It is
        ' appended with no leading AND, so the returned text has to carry its own connector for
        ' the SQL to parse; it is given C_Sede even when that is empty.
        If Escluso Then
            QuerySQL = QuerySQL & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If
        ' With an area set, only rows whose idprogettorendiconto is listed in AreaBilProgetti for
        ' that area are kept.
        If IsNothing.IsNt(Id_Area) = False Then
            QuerySQL = QuerySQL & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            QuerySQL = QuerySQL & vbCrLf & " where IdAreaBil =" & Id_Area
            QuerySQL = QuerySQL & vbCrLf & " and  "
            QuerySQL = QuerySQL & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            QuerySQL = QuerySQL & vbCrLf & "  ) "
        End If
        ' CheckState 1 is Checked. When ticked, only transactions (identified by NumeroTransazione
        ' plus idsede) that have some line on the opening account are kept.
        If Check3.CheckState = 1 Then
            QuerySQL = QuerySQL & vbCrLf & " and ( EXISTS"
            QuerySQL = QuerySQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            QuerySQL = QuerySQL & vbCrLf & "  WHERE"
            QuerySQL = QuerySQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            QuerySQL = QuerySQL & vbCrLf & " and B.idsede = P.idsede"
            QuerySQL = QuerySQL & vbCrLf & " and ("
            QuerySQL = QuerySQL & vbCrLf & " b.idconto = " & Id_contoApertura()
            QuerySQL = QuerySQL & vbCrLf & " )))  "
        Else
            ' When unticked, any transaction with a line on either closing account is excluded as
            ' a whole, not just that line.
            QuerySQL = QuerySQL & vbCrLf & " and (NOT EXISTS"
            QuerySQL = QuerySQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            QuerySQL = QuerySQL & vbCrLf & "  WHERE"
            QuerySQL = QuerySQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            QuerySQL = QuerySQL & vbCrLf & " and B.idsede = P.idsede"
            QuerySQL = QuerySQL & vbCrLf & " and ("
            QuerySQL = QuerySQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            QuerySQL = QuerySQL & vbCrLf & " or"
            QuerySQL = QuerySQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            QuerySQL = QuerySQL & vbCrLf & " )))  "
        End If
        ' Escluso also restricts the sums to rows flagged Loco = 1.
        If Escluso Then
            QuerySQL = QuerySQL & vbCrLf & " AND (P.Loco = 1)"
        End If

        ' GROUP BY lists every selected non-aggregated column except the constants. Adding a
        ' non-constant column to the SELECT needs a matching entry here, or the Create fails.
        QuerySQL = QuerySQL & vbCrLf & " GROUP BY "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Ordine, "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.IDMacro, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.IdGruppi, "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Natura, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Gruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Sottogruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.budgetitem, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Dettagli, "

        QuerySQL = QuerySQL & vbCrLf & " P.idvaluta"
        QuerySQL = QuerySQL & vbCrLf & ",GruppiCogeRiclCee.IdGruppoC"

        QuerySQL = QuerySQL & vbCrLf & " )"
        On Error GoTo errore_tabella

        ' If this Create fails, the handler resumes at the next line and the later views are still
        ' built against whatever exists.
        cn.Execute(QuerySQL)
        On Error Resume Next
        QuerySQL = "drop view EstrazioneBilancioProgettoSoloLoco "
        cn.Execute(QuerySQL)
        On Error GoTo errore_tabella

        ' Repeats the first view over PN_loco, with the sums renamed ValutaLoco and SaldoLoco, no
        ' IdGruppoC and no ESoloLocoRifatta condition. A change to the shared filters has to be
        ' made in both blocks to keep the two views comparable.
        QuerySQL = "Create view EstrazioneBilancioProgettoSoloLoco as ("

        QuerySQL = QuerySQL & vbCrLf & " SELECT "

        QuerySQL = QuerySQL & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        QuerySQL = QuerySQL & vbCrLf & "'" & DataIni & "' as Inizio , "

        QuerySQL = QuerySQL & vbCrLf & "'" & DataFin & "' as Fine , "

        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Ordine, "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.IDMacro, "

        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.IdGruppi, "

        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Natura, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Gruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Sottogruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.budgetitem as contoreport, "

        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Dettagli, "

        QuerySQL = QuerySQL & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
        QuerySQL = QuerySQL & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As SaldoLoco "


        QuerySQL = QuerySQL & vbCrLf & ",P.idvaluta"

        If IsNothing.IsNt(C_Sede) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", " & C_Sede & " as id_sede"
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                QuerySQL = QuerySQL & vbCrLf & ", " & C_Coord & " as id_sede"
            Else
                QuerySQL = QuerySQL & vbCrLf & ", 0 as id_sede"
            End If
        End If
        If IsNothing.IsNt(Id_Area) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        If IsNothing.IsNt(C_Donor) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNothing.IsNt(C_Stato) = False Then
            QuerySQL = QuerySQL & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        QuerySQL = QuerySQL & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        QuerySQL = QuerySQL & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"

        ' PN_loco replaces NomeContabilità as P here. The opening and closing-account subqueries
        ' below still read NomeContabilità, matched to P by NumeroTransazione and idsede.
        QuerySQL = QuerySQL & vbCrLf & "         PN_loco as P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"

        QuerySQL = QuerySQL & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"

        QuerySQL = QuerySQL & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        If IsNothing.IsNt(C_Coord) = False Then
            QuerySQL = QuerySQL & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        QuerySQL = QuerySQL & vbCrLf & " WHERE "
        QuerySQL = QuerySQL & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        QuerySQL = QuerySQL & vbCrLf & "  and  "
        QuerySQL = QuerySQL & vbCrLf & " P.DataTransazione Between "
        QuerySQL = QuerySQL & StringaData(DataIni)
        QuerySQL = QuerySQL & vbCrLf & " And "
        QuerySQL = QuerySQL & StringaData(DataFin)
        If IsNothing.IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                QuerySQL = QuerySQL & vbCrLf & " and  ("
                QuerySQL = QuerySQL & vbCrLf & " P.idsedeamm= " & C_Sede
                QuerySQL = QuerySQL & vbCrLf & "   )"
            Else
                If Escluso Then
                    QuerySQL = QuerySQL & vbCrLf & " and "
                    QuerySQL = QuerySQL & vbCrLf & " (P.idsedecompetenza= " & C_Sede & " Or   P.idsedeamm= " & C_Sede & ")"
                Else
                    QuerySQL = QuerySQL & vbCrLf & " and ("
                    QuerySQL = QuerySQL & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    QuerySQL = QuerySQL & vbCrLf & "   )"
                End If

            End If
        Else
            If IsNothing.IsNt(C_Coord) = False Then
                QuerySQL = QuerySQL & vbCrLf & " and ("
                QuerySQL = QuerySQL & vbCrLf & " P.idsedecompetenza= " & C_Coord
                QuerySQL = QuerySQL & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                QuerySQL = QuerySQL & vbCrLf & " " & " Or "
                QuerySQL = QuerySQL & vbCrLf & " P.idsedeamm= " & C_Coord
                QuerySQL = QuerySQL & vbCrLf & "   )"
            Else
                If IsNothing.IsNt(C_Stato) = False Then
                    If Check7.CheckState <> CheckState.Checked And Escluso = False Then
                        If IsNothing.IsNt(C_Stato) = False Then
                            StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                            QuerySQL = QuerySQL & vbCrLf & " and "
                            QuerySQL = QuerySQL & vbCrLf & StringaUtile
                        End If
                    Else
                        If IsNothing.IsNt(C_Stato) = False Then
                            StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                            QuerySQL = QuerySQL & vbCrLf & " and "
                            QuerySQL = QuerySQL & vbCrLf & StringaUtile
                        End If

                    End If
                End If
            End If
        End If

        If IsNothing.IsNt(Id_Area) = False Then
            QuerySQL = QuerySQL & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            QuerySQL = QuerySQL & vbCrLf & " where IdAreaBil =" & Id_Area
            QuerySQL = QuerySQL & vbCrLf & " and  "
            QuerySQL = QuerySQL & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            QuerySQL = QuerySQL & vbCrLf & "  ) "
        End If
        If Check3.CheckState = 1 Then
            QuerySQL = QuerySQL & vbCrLf & " and ( EXISTS"
            QuerySQL = QuerySQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            QuerySQL = QuerySQL & vbCrLf & "  WHERE"
            QuerySQL = QuerySQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            QuerySQL = QuerySQL & vbCrLf & " and B.idsede = P.idsede"
            QuerySQL = QuerySQL & vbCrLf & " and ("
            QuerySQL = QuerySQL & vbCrLf & " b.idconto = " & Id_contoApertura()
            QuerySQL = QuerySQL & vbCrLf & " )))  "
        Else
            QuerySQL = QuerySQL & vbCrLf & " and (NOT EXISTS"
            QuerySQL = QuerySQL & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            QuerySQL = QuerySQL & vbCrLf & "  WHERE"
            QuerySQL = QuerySQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            QuerySQL = QuerySQL & vbCrLf & " and B.idsede = P.idsede"
            QuerySQL = QuerySQL & vbCrLf & " and ("
            QuerySQL = QuerySQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            QuerySQL = QuerySQL & vbCrLf & " or"
            QuerySQL = QuerySQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            QuerySQL = QuerySQL & vbCrLf & " )))  "
        End If
        If Escluso Then
            QuerySQL = QuerySQL & vbCrLf & " AND (P.Loco = 1)"
        End If

        QuerySQL = QuerySQL & vbCrLf & " GROUP BY "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Ordine, "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.IDMacro, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.IdGruppi, "
        QuerySQL = QuerySQL & vbCrLf & " OrdineBilancio.Natura, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Gruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Sottogruppi, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.budgetitem, "
        QuerySQL = QuerySQL & vbCrLf & " gruppicoge.Dettagli, "

        ' Without IdGruppoC in the grouping, this view has one row per combination of the listed
        ' columns, unlike the first view.
        QuerySQL = QuerySQL & vbCrLf & " P.idvaluta"

        QuerySQL = QuerySQL & vbCrLf & " )"
        On Error GoTo errore_tabella

        cn.Execute(QuerySQL)

        On Error Resume Next
        QuerySQL = "drop view EstrazioneBilancioProgetto "
        cn.Execute(QuerySQL)
        On Error GoTo errore_tabella

        ' Must be created after the two views above, because it selects from both of them.
        QuerySQL = "Create view EstrazioneBilancioProgetto as ("

        QuerySQL = QuerySQL & vbCrLf & " SELECT "
        QuerySQL = QuerySQL & vbCrLf & " EstrazioneBilancioProgettoCompl.IsoValuta"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Inizio"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Fine"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Ordine"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.IDMacro"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppi"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Natura"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Gruppi"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Sottogruppi"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.contoreport"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Dettagli"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Valuta"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Saldo"
        ' The local amounts come from the SoloLoco view and are NULL wherever the LEFT JOIN finds
        ' no local row.
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoSoloLoco.ValutaLoco"
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoSoloLoco.SaldoLoco"
        QuerySQL = QuerySQL & vbCrLf & " ,EstrazioneBilancioProgettoCompl.IdValuta "
        QuerySQL = QuerySQL & vbCrLf & " , EstrazioneBilancioProgettoCompl.Id_sede"


        ' The join compares Ordine, IDMacro, IdGruppi, contoreport and IdValuta only. A local row
        ' therefore matches every complete row sharing those five values, whatever their Natura,
        ' Gruppi, Sottogruppi or Dettagli. A NULL contoreport never compares equal, so such rows
        ' get NULL local amounts.
        QuerySQL = QuerySQL & vbCrLf & " FROM  EstrazioneBilancioProgettoCompl LEFT  JOIN"
        QuerySQL = QuerySQL & vbCrLf & " EstrazioneBilancioProgettoSoloLoco ON EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine AND"
        QuerySQL = QuerySQL & vbCrLf & " EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro AND"
        QuerySQL = QuerySQL & vbCrLf & " EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi AND"

        QuerySQL = QuerySQL & vbCrLf & " EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport AND"

        QuerySQL = QuerySQL & vbCrLf & " EstrazioneBilancioProgettoCompl.IdValuta = EstrazioneBilancioProgettoSoloLoco.IdValuta"
        QuerySQL = QuerySQL & vbCrLf & " )"
        On Error GoTo errore_tabella

        cn.Execute(QuerySQL)
        ' Reached both after a clean run and after handled errors, since the handler resumes
        ' forward.
        RefreshLinks()
        Exit Sub
' Handles errors for every step after the guards: it shows the message, saves the current SQL
' through SalvaInTxtComando, then resumes at the statement after the one that failed.
errore_tabella:
        MsgBox(Err.Description)
        SalvaInTxtComando(QuerySQL)
        Resume Next
    End Sub

End Class
