' Rebuilds three SQL views that hold a balance extraction for one date range and currency code,
' then refreshes links. StampaBilancioSedeInValuta first recreates
' EstrazioneBilancioProgettoCompl, which reads from the ledger table named in
' VariabiliComuni.NomeContabilità. It then recreates EstrazioneBilancioProgettoSoloLoco, which
' reads from PN_loco. Both are filtered by the same rules, which use the sede, C_Coord, C_Stato,
' the area, the Check3 and Check7 boxes and the Escluso flag. EstrazioneBilancioProgetto is
' created last as a left join of the two, so the order of the three Execute calls on
' ModuliUniversali.cn matters.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form


#Region "Creazione delle piccole viste di escusione con IDSede e IsoValuta in vista dei successivi Totali legano da collegamenti"

    ''' <summary>
    ''' Returns without doing anything when a date or IsoValuta fails IsNt. Otherwise it drops and
    ''' recreates each view in turn. Errors while building or creating a view go to L0, which
    ''' reports them and resumes, so the later views and RefreshLinks are still attempted.
    ''' </summary>
    Public Sub StampaBilancioSedeInValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)
        Dim f As String

        ' When a value is missing, no view is touched, so the views from the previous run stay as
        ' they were.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' Dropping a view that does not exist yet raises an error. Resume Next ignores that error
        ' so that the first run still reaches the CREATE.
        On Error Resume Next
        f = "drop view EstrazioneBilancioProgettoCompl "
        ModuliUniversali.cn.Execute(f)
        On Error GoTo L0

        f = "Create view EstrazioneBilancioProgettoCompl as ("
        f = f & vbCrLf & " SELECT "
        ' Single quotes are doubled so that the code stays a single SQL literal. The currency code
        ' is a constant column here, not a filter.
        f = f & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' The dates are written as text through VB's Date-to-String conversion, so their format
        ' follows the current culture. The WHERE clause instead uses StringaData.
        f = f & vbCrLf & "'" & DataIni & "' as Inizio , "
        f = f & vbCrLf & "'" & DataFin & "' as Fine , "
        f = f & vbCrLf & " OrdineBilancio.Ordine, "
        f = f & vbCrLf & " OrdineBilancio.IDMacro, "
        f = f & vbCrLf & " gruppicoge.IdGruppi, "
        f = f & vbCrLf & " OrdineBilancio.Natura, "
        f = f & vbCrLf & " gruppicoge.Gruppi, "
        f = f & vbCrLf & " gruppicoge.Sottogruppi, "
        f = f & vbCrLf & " gruppicoge.budgetitem as contoreport, "
        f = f & vbCrLf & " gruppicoge.Dettagli, "
        ' Valuta nets deposits against withdrawals, and Saldo nets DareBLoco against AvereBLoco,
        ' both cast to two decimals. For example, deposits of 100 with 30 withdrawn give Valuta
        ' 70, and Dare 50 with Avere 80 gives Saldo -30.
        f = f & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
        f = f & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        f = f & vbCrLf & ",P.idvaluta"
        ' id_sede is a constant column: C_Sede when set, otherwise C_Coord, otherwise 0. This
        ' follows the same priority as the WHERE branches below.
        If Not IsNt(C_Sede) Then
            f = f & vbCrLf & ", " & C_Sede & " as id_sede"
        ElseIf Not IsNt(C_Coord) Then
            f = f & vbCrLf & ", " & C_Coord & " as id_sede"
        Else
            f = f & vbCrLf & ", 0 as id_sede"
        End If
        ' These literal columns need no GROUP BY entry. Each one is added only when its value is
        ' set.
        If Not IsNt(VariabiliComuni.Id_Area) Then
            f = f & vbCrLf & ", " & CStr(VariabiliComuni.Id_Area) & " as idAreaBil"
        End If
        If Not IsNt(C_Donor) Then
            f = f & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            f = f & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' IdGruppoC comes from the left outer join, so it is null for groups without a
        ' reclassification row. It is also a GROUP BY key in this view, but it does not appear in
        ' the SoloLoco view.
        f = f & vbCrLf & "         ,GruppiCogeRiclCee.IdGruppoC"
        f = f & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        f = f & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
        ' The ledger table name is concatenated in and aliased P, and every filter below refers to
        ' P.
        f = f & vbCrLf & "        " & VariabiliComuni.NomeContabilità & " as  P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        f = f & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        f = f & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' This join is added whenever C_Coord is set. Because it is an inner join, only rows whose
        ' IdSedeAmm has a matching AreeGeografiche row survive. The coordination filter below
        ' needs it to reach IdSedePrincipale.
        If Not IsNt(C_Coord) Then
            f = f & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        f = f & vbCrLf & " WHERE "
        ' Only macro groups 1 to 4 are included. BETWEEN includes both end dates.
        f = f & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        f = f & vbCrLf & "  and  "
        f = f & vbCrLf & " P.DataTransazione Between "
        f = f & ModuliUniversali.StringaData(DataIni)
        f = f & vbCrLf & " And "
        f = f & ModuliUniversali.StringaData(DataFin)
        ' With Check7 ticked, only the administrative sede counts. Otherwise the competence sede
        ' counts, widened to competence or administrative sede when Escluso is set. For example,
        ' C_Sede 12 with Check7 clear and Escluso false gives "and ( P.idsedecompetenza= 12 )".
        If Not IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                f = f & vbCrLf & " and  ("
                f = f & vbCrLf & " P.idsedeamm= " & C_Sede
                f = f & vbCrLf & "   )"
            Else
                If VariabiliComuni.Escluso Then
                    f = f & vbCrLf & " and ( P.idsedecompetenza= " & C_Sede & " OR  P.idsedeamm= " & C_Sede & ")"
                Else
                    f = f & vbCrLf & " and ("
                    f = f & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    f = f & vbCrLf & "   )"
                End If
            End If
        ElseIf Not IsNt(C_Coord) Then
            ' When no sede is given, the coordination id matches a row by its competence sede, by
            ' the principal sede of its administrative area, or by its administrative sede.
            f = f & vbCrLf & " and ("
            f = f & vbCrLf & " P.idsedecompetenza= " & C_Coord
            f = f & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            f = f & vbCrLf & "  Or "
            f = f & vbCrLf & " P.idsedeamm= " & C_Coord
            f = f & vbCrLf & "   )"
        ElseIf Not IsNt(C_Stato) Then
            ' When only a state is given, the predicate text comes from StringheSedi: SediBilAmm
            ' when both Check7 and Escluso are off, and SediBilSoloAmm otherwise. The returned
            ' text is appended after "and" as a complete condition on alias P.
            If Not (Check7.CheckState = CheckState.Checked) And Not VariabiliComuni.Escluso Then
                If Not IsNt(C_Stato) Then
                    ' StringaUtile is not local to this method and is overwritten here.
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    f = f & vbCrLf & " and "
                    f = f & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    f = f & vbCrLf & " and "
                    f = f & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' Keeps only rows whose P.idprogettorendiconto is listed for the selected area in
        ' AreaBilProgetti.
        If Not IsNt(VariabiliComuni.Id_Area) Then
            f = f & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            f = f & vbCrLf & " where IdAreaBil =" & CStr(VariabiliComuni.Id_Area)
            f = f & vbCrLf & " and  "
            f = f & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            f = f & vbCrLf & "  ) "
        End If
        ' With Check3 ticked, only transactions that contain a line on the opening account are
        ' kept. With it cleared, any transaction holding a line on either closing account is
        ' dropped. Lines belong to the same transaction when both NumeroTransazione and idsede
        ' match.
        If Check3.CheckState = CheckState.Checked Then
            f = f & vbCrLf & " and ( EXISTS"
            f = f & vbCrLf & " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            f = f & vbCrLf & "  WHERE"
            f = f & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            f = f & vbCrLf & " and B.idsede = P.idsede"
            f = f & vbCrLf & " and ("
            f = f & vbCrLf & " b.idconto = " & CStr(Funzioni_leggi_conto_fornitori.Id_contoApertura())
            f = f & vbCrLf & " )))  "
        Else
            f = f & vbCrLf & " and (NOT EXISTS"
            f = f & vbCrLf & " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            f = f & vbCrLf & "  WHERE"
            f = f & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            f = f & vbCrLf & " and B.idsede = P.idsede"
            f = f & vbCrLf & " and ("
            f = f & vbCrLf & " b.idconto = " & CStr(Funzioni_leggi_conto_fornitori.Id_contoChiusuraP())
            f = f & vbCrLf & " or"
            f = f & vbCrLf & " b.idconto = " & CStr(Funzioni_leggi_conto_fornitori.Id_contoChiusuraE())
            f = f & vbCrLf & " )))  "
        End If
        ' When Escluso is set, only rows flagged Loco = 1 are kept.
        If VariabiliComuni.Escluso Then
            f = f & vbCrLf & " AND (P.Loco = 1)"
        End If
        ' The GROUP BY must list every non-aggregated, non-literal column of the SELECT. A column
        ' added above but not here makes CREATE VIEW fail.
        f = f & vbCrLf & " GROUP BY "
        f = f & vbCrLf & " OrdineBilancio.Ordine, "
        f = f & vbCrLf & " OrdineBilancio.IDMacro, "
        f = f & vbCrLf & " gruppicoge.IdGruppi, "
        f = f & vbCrLf & " OrdineBilancio.Natura, "
        f = f & vbCrLf & " gruppicoge.Gruppi, "
        f = f & vbCrLf & " gruppicoge.Sottogruppi, "
        f = f & vbCrLf & " gruppicoge.budgetitem, "
        f = f & vbCrLf & " gruppicoge.Dettagli, "
        f = f & vbCrLf & " P.idvaluta"
        f = f & vbCrLf & ",GruppiCogeRiclCee.IdGruppoC"
        f = f & vbCrLf & " )"
        ' From here on, an error jumps to L0 instead of being ignored.
        On Error GoTo L0
        ModuliUniversali.cn.Execute(f)

        On Error Resume Next
        ' Same drop-and-ignore step as for the first view.
        f = "drop view EstrazioneBilancioProgettoSoloLoco "
        ModuliUniversali.cn.Execute(f)
        On Error GoTo L0

        ' Same shape as the first view, but it reads PN_loco and names its sums ValutaLoco and
        ' SaldoLoco so that the combining view can show both pairs side by side. It has no
        ' IdGruppoC column.
        f = "Create view EstrazioneBilancioProgettoSoloLoco as ("
        f = f & vbCrLf & " SELECT "
        f = f & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        f = f & vbCrLf & "'" & DataIni & "' as Inizio , "
        f = f & vbCrLf & "'" & DataFin & "' as Fine , "
        f = f & vbCrLf & " OrdineBilancio.Ordine, "
        f = f & vbCrLf & " OrdineBilancio.IDMacro, "
        f = f & vbCrLf & " gruppicoge.IdGruppi, "
        f = f & vbCrLf & " OrdineBilancio.Natura, "
        f = f & vbCrLf & " gruppicoge.Gruppi, "
        f = f & vbCrLf & " gruppicoge.Sottogruppi, "
        f = f & vbCrLf & " gruppicoge.budgetitem as contoreport, "
        f = f & vbCrLf & " gruppicoge.Dettagli, "
        f = f & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
        f = f & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As SaldoLoco "
        f = f & vbCrLf & ",P.idvaluta"
        If Not IsNt(C_Sede) Then
            f = f & vbCrLf & ", " & C_Sede & " as id_sede"
        ElseIf Not IsNt(C_Coord) Then
            f = f & vbCrLf & ", " & C_Coord & " as id_sede"
        Else
            f = f & vbCrLf & ", 0 as id_sede"
        End If
        If Not IsNt(VariabiliComuni.Id_Area) Then
            f = f & vbCrLf & ", " & CStr(VariabiliComuni.Id_Area) & " as idAreaBil"
        End If
        If Not IsNt(C_Donor) Then
            f = f & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            f = f & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        f = f & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        f = f & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
        ' Only the source table differs here. The filters below follow the same rules as in the
        ' first view.
        f = f & vbCrLf & "         PN_loco as P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        f = f & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        f = f & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        If Not IsNt(C_Coord) Then
            f = f & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        f = f & vbCrLf & " WHERE "
        f = f & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        f = f & vbCrLf & "  and  "
        f = f & vbCrLf & " P.DataTransazione Between "
        f = f & ModuliUniversali.StringaData(DataIni)
        f = f & vbCrLf & " And "
        f = f & ModuliUniversali.StringaData(DataFin)
        If Not IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                f = f & vbCrLf & " and  ("
                f = f & vbCrLf & " P.idsedeamm= " & C_Sede
                f = f & vbCrLf & "   )"
            Else
                If VariabiliComuni.Escluso Then
                    f = f & vbCrLf & " and "
                    f = f & vbCrLf & " (P.idsedecompetenza= " & C_Sede & " Or   P.idsedeamm= " & C_Sede & ")"
                Else
                    f = f & vbCrLf & " and ("
                    f = f & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    f = f & vbCrLf & "   )"
                End If
            End If
        ElseIf Not IsNt(C_Coord) Then
            f = f & vbCrLf & " and ("
            f = f & vbCrLf & " P.idsedecompetenza= " & C_Coord
            f = f & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            f = f & vbCrLf & "  Or "
            f = f & vbCrLf & " P.idsedeamm= " & C_Coord
            f = f & vbCrLf & "   )"
        ElseIf Not IsNt(C_Stato) Then
            If Not (Check7.CheckState = CheckState.Checked) And Not VariabiliComuni.Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    f = f & vbCrLf & " and "
                    f = f & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    f = f & vbCrLf & " and "
                    f = f & vbCrLf & StringaUtile
                End If
            End If
        End If
        If Not IsNt(VariabiliComuni.Id_Area) Then
            f = f & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            f = f & vbCrLf & " where IdAreaBil =" & CStr(VariabiliComuni.Id_Area)
            f = f & vbCrLf & " and  "
            f = f & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            f = f & vbCrLf & "  ) "
        End If
        If Check3.CheckState = CheckState.Checked Then
            f = f & vbCrLf & " and ( EXISTS"
            ' The opening and closing account test still reads the ledger table named by
            ' NomeContabilità, not PN_loco. Local rows are therefore kept or dropped according to
            ' the lines of the matching transaction in that table.
            f = f & vbCrLf & " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            f = f & vbCrLf & "  WHERE"
            f = f & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            f = f & vbCrLf & " and B.idsede = P.idsede"
            f = f & vbCrLf & " and ("
            f = f & vbCrLf & " b.idconto = " & CStr(Funzioni_leggi_conto_fornitori.Id_contoApertura())
            f = f & vbCrLf & " )))  "
        Else
            f = f & vbCrLf & " and (NOT EXISTS"
            f = f & vbCrLf & " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            f = f & vbCrLf & "  WHERE"
            f = f & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            f = f & vbCrLf & " and B.idsede = P.idsede"
            f = f & vbCrLf & " and ("
            f = f & vbCrLf & " b.idconto = " & CStr(Funzioni_leggi_conto_fornitori.Id_contoChiusuraP())
            f = f & vbCrLf & " or"
            f = f & vbCrLf & " b.idconto = " & CStr(Funzioni_leggi_conto_fornitori.Id_contoChiusuraE())
            f = f & vbCrLf & " )))  "
        End If
        If VariabiliComuni.Escluso Then
            f = f & vbCrLf & " AND (P.Loco = 1)"
        End If
        f = f & vbCrLf & " GROUP BY "
        f = f & vbCrLf & " OrdineBilancio.Ordine, "
        f = f & vbCrLf & " OrdineBilancio.IDMacro, "
        f = f & vbCrLf & " gruppicoge.IdGruppi, "
        f = f & vbCrLf & " OrdineBilancio.Natura, "
        f = f & vbCrLf & " gruppicoge.Gruppi, "
        f = f & vbCrLf & " gruppicoge.Sottogruppi, "
        f = f & vbCrLf & " gruppicoge.budgetitem, "
        f = f & vbCrLf & " gruppicoge.Dettagli, "
        f = f & vbCrLf & " P.idvaluta"
        ' This view is grouped without IdGruppoC. One local row can therefore pair with several
        ' first-view rows that differ only in IdGruppoC.
        f = f & vbCrLf & " )"
        On Error GoTo L0
        ModuliUniversali.cn.Execute(f)

        On Error Resume Next
        f = "drop view EstrazioneBilancioProgetto "
        ModuliUniversali.cn.Execute(f)
        On Error GoTo L0

        ' This view is built last because it selects from both earlier views, and CREATE VIEW
        ' fails if either one is missing.
        f = "Create view EstrazioneBilancioProgetto as ("
        f = f & vbCrLf & " SELECT "
        f = f & vbCrLf & " EstrazioneBilancioProgettoCompl.IsoValuta"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Inizio"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Fine"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Ordine"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.IDMacro"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppi"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Natura"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Gruppi"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Sottogruppi"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.contoreport"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Dettagli"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Valuta"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Saldo"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoSoloLoco.ValutaLoco"
        f = f & vbCrLf & " , EstrazioneBilancioProgettoSoloLoco.SaldoLoco"
        ' idAreaBil, Donor, IdStato and IdGruppoC are not carried into this view.
        f = f & vbCrLf & " ,EstrazioneBilancioProgettoCompl.IdValuta "
        f = f & vbCrLf & " , EstrazioneBilancioProgettoCompl.Id_sede"
        f = f & vbCrLf & " FROM  EstrazioneBilancioProgettoCompl "
        ' Every first-view row is kept. Where PN_loco has no row with the same order, macro,
        ' group, report account and currency, ValutaLoco and SaldoLoco are null. Groups that exist
        ' only in the local view do not appear.
        f = f & vbCrLf & "LEFT JOIN EstrazioneBilancioProgettoSoloLoco ON EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine "
        f = f & vbCrLf & "AND EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro "
        f = f & vbCrLf & "AND EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi "
        f = f & vbCrLf & "AND EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport "
        f = f & vbCrLf & "AND EstrazioneBilancioProgettoCompl.IdValuta = EstrazioneBilancioProgettoSoloLoco.IdValuta"
        f = f & vbCrLf & " )"
        On Error GoTo L0
        ModuliUniversali.cn.Execute(f)

        ' Runs once, after all three views have been recreated.
        CollegaTabelleLinked.RefreshLinks()
        Exit Sub
' Shows the error text and passes the SQL being built or run to SalvaInTxtComando. It then resumes
' at the statement after the one that failed.
L0:
        MsgBox(Err.Description)
        ModuliUniversali.SalvaInTxtComando(f)
        Resume Next
    End Sub

#End Region

End Class
