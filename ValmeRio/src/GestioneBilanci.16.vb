' Drops and rebuilds the SQL view EstrazioneBilancioRpt from the ledger table named in
' NomeContabilità, then runs the statement on the shared connection cn; the view itself is the
' only output. The view is the UNION of three grouped SELECTs: one row per project short title for
' mastro-4 entries, one row per account classification for mastro 1 and 4 with idprogetto equal to
' 10000001, and one row per classification for the other mastri. Each branch applies the same
' date, state or sede, transaction, project, area and donor filters. Besides its parameters, the
' routine reads the shared values Id_LinguaClient, Id_Area and NomeContabilità, and writes Escluso
' and StringaUtile.
Imports System.Data.OleDb
Imports System.Management
Partial Module GestioneBilanci
    ''' <summary>
    ''' Check1 sets Escluso. Check2 only narrows the older sede filter, Check3 picks between the
    ''' opening-entry filter and the closing-entry filter, and Check7 picks the administrative-only
    ''' state filter. C_Progetto, C_Sede, C_Stato and C_Donor are optional; each one adds columns
    ''' and conditions only when IsNothing.IsNt says it is present.
    ''' </summary>
    Public Sub StampaBilancioPdCVerificaProEasy(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' These checks come before the DROP, so when a date or the currency is missing the routine
        ' returns and any existing view is left untouched.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub
        If IsNothing.IsNt(IsoValuta) Then Exit Sub
        On Error GoTo errore

        Dim MSG As String

        ' CREATE VIEW fails when a view with that name already exists, so the old one is dropped
        ' first; the view is therefore absent until the CREATE below succeeds.
        MSG = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(MSG)


        ' Escluso is shared state rather than a local. It is reset on every call and then read by
        ' all three branches to choose the state filter and the extra ESoloLocoRifatta condition.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        ' The opening parenthesis wraps all three UNION members and is closed by the final " ) "
        ' appended just before execution.
        MSG = "Create view EstrazioneBilancioRpt as ("

        ' The first branch collapses project expenditures into one row per project short title. It
        ' gets fixed values Ordine 2, IDMacro 4 and IdGruppi 'A' so these rows can sit and sort
        ' beside the classified rows from the other branches.
        MSG = MSG & vbCrLf & " SELECT  TOP (100) PERCENT "
        MSG = MSG & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are written as text using Visual Basic's default Date-to-String
        ' conversion, while the WHERE bounds further down go through StringaData; the two formats
        ' are not guaranteed to match.
        MSG = MSG & vbCrLf & "'" & DataIni & "' as Inizio , "
        MSG = MSG & vbCrLf & "'" & DataFin & "' as Fine , "
        MSG = MSG & vbCrLf & " 2 as Ordine, "
        MSG = MSG & vbCrLf & " 4 as IDMacro, "
        MSG = MSG & vbCrLf & " 'A' as IdGruppi, "

        ' Only the literal labels change with the client language; the filters and amounts are
        ' identical.
        If Id_LinguaClient = "EN" Then
            MSG = MSG & vbCrLf & " 'Expenditures for cofin-projects' as Natura, "
            MSG = MSG & vbCrLf & "  'Expenditures for cofin-projects' as  Conto, "
            MSG = MSG & vbCrLf & " 'Expenditures for cofin-projects' as Gruppi, "
            MSG = MSG & vbCrLf & " 'Expenditures for cofin-projects' as Sottogruppi, "
        Else
            MSG = MSG & vbCrLf & " 'Oneri Progetto' as Natura, "
            MSG = MSG & vbCrLf & "  'Oneri Progetto' as  Conto, "
            MSG = MSG & vbCrLf & " 'Oneri Progetto' as Gruppi, "
            MSG = MSG & vbCrLf & " 'Oneri Progetto' as Sottogruppi, "
        End If
        MSG = MSG & vbCrLf & " 'A' as Contoreport, "
        MSG = MSG & vbCrLf & " Progetti.titolobreve AS NomeConto, "
        ' Saldo is debit minus credit in the reporting currency, rounded to two decimals. For
        ' example, entries of DValuta 100 / AValuta 0 and DValuta 0 / AValuta 30 give 70.00.
        MSG = MSG & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        ' UNION matches columns by position, so every optional column added here must be added in
        ' the same order in the other two branches, or the CREATE fails.
        If Not IsNothing.IsNt(C_Progetto) Then MSG = MSG & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", P.idsedecompetenza"
        ' Id_Sede, Donor, IdStato and idAreaBil are constants, so they need no GROUP BY entry,
        ' unlike idprogettorendiconto and idsedecompetenza.
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", " & C_Sede & " as Id_Sede"
        ' Donor
        If Not IsNothing.IsNt(C_Donor) Then MSG = MSG & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        ' Stato
        If Not IsNothing.IsNt(C_Stato) Then MSG = MSG & vbCrLf & ", " & C_Stato & " as IdStato"

        ' Id_Area is shared state, not a parameter; when it is set it adds both a column and an
        ' AreaBilProgetti filter in every branch.
        If Not IsNothing.IsNt(Id_Area) Then
            MSG = MSG & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        MSG = MSG & vbCrLf & " FROM "
        MSG = MSG & vbCrLf & "        conti INNER JOIN"
        MSG = MSG & vbCrLf & "        OrdineBilancio INNER JOIN"
        MSG = MSG & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        MSG = MSG & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name comes from NomeContabilità and is aliased P. Every filter below,
        ' and the fragments returned by SediBilAmm, SediBilSoloAmm and ESoloLocoRifatta, refer to
        ' that alias.
        MSG = MSG & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' This is a LEFT JOIN, so entries whose idprogettorendiconto matches no project are still
        ' summed and grouped under a NULL NomeConto.
        MSG = MSG & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto "
        MSG = MSG & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        MSG = MSG & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        MSG = MSG & vbCrLf & " WHERE "

        ' This branch takes mastro-4 rows with idprogetto above 10000001, while the second branch
        ' takes mastro-4 rows with idprogetto exactly 10000001; a row with a smaller idprogetto
        ' lands in neither.
        MSG = MSG & vbCrLf & " ( conti.idmastro = 4) and  "
        MSG = MSG & vbCrLf & "( P.idprogetto > 10000001) and "

        ' BETWEEN is inclusive at both ends.
        MSG = MSG & vbCrLf & " P.DataTransazione Between "
        MSG = MSG & StringaData(DataIni)
        MSG = MSG & vbCrLf & " And "

        MSG = MSG & StringaData(DataFin)
        ' Nuova Gestione degli stati
        If Not IsNothing.IsNt(C_Stato) Then

            ' The only case that reaches SediBilAmm is Check7 = 0 with Check1 not set to 1. Check7
            ' = 1 or Check1 = 1 switches to SediBilSoloAmm.
            If Check7 = 0 And Escluso = False Then

                ' Bilancio Stato
                If Not IsNothing.IsNt(C_Stato) Then
                    ' StringaUtile is shared state overwritten here. The returned text is inserted
                    ' as a complete condition after " and ".
                    StringaUtile = SediBilAmm("P", C_Stato)
                    MSG = MSG & vbCrLf & " and "
                    MSG = MSG & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    MSG = MSG & vbCrLf & " and "
                    MSG = MSG & vbCrLf & StringaUtile
                End If
            End If

        Else

            ' Verione Vecchia
            If Not IsNothing.IsNt(C_Sede) Then
                ' With Check1 = 1 or Check7 = 1, only the administrative sede is matched. For
                ' example, C_Sede 5 adds "and ( P.idsedeamm= 5 )".
                If Escluso = True Or Check7 = 1 Then
                    MSG = MSG & vbCrLf & " and ("
                    MSG = MSG & vbCrLf & " P.idsedeamm= " & C_Sede
                    MSG = MSG & vbCrLf & "   )"
                Else
                    MSG = MSG & vbCrLf & " and ("
                    MSG = MSG & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    ' Otherwise, with Check2 = 1 only idsedecompetenza = 5 is matched; any other
                    ' Check2 value also accepts idsedeamm = 5 through the OR inside the
                    ' parentheses.
                    If Not Check2 = 1 Then
                        MSG = MSG & vbCrLf & "  Or "
                        MSG = MSG & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    MSG = MSG & vbCrLf & "   )"
                End If
            End If

        End If
        If Escluso = True Then
            ' The fragment is appended with no " and " of its own, so it must supply its own
            ' leading connector to keep the WHERE valid.
            MSG = MSG & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        ' The test is per transaction: an entry is kept or dropped by looking at any entry of the
        ' same NumeroTransazione and idsede. With Check3 = 1, only transactions that touch the
        ' Id_contoApertura() account are kept.
        If Check3 = 1 Then
            MSG = MSG & vbCrLf & " and ( EXISTS"
            MSG = MSG & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            MSG = MSG & vbCrLf & "  WHERE"
            MSG = MSG & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            MSG = MSG & vbCrLf & " and B.idsede =  P.idsede"
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoApertura()
            MSG = MSG & vbCrLf & " )))  "
        Else
            ' Any other Check3 value drops every entry of a transaction that touches either the
            ' Id_contoChiusuraP() or the Id_contoChiusuraE() account.
            MSG = MSG & vbCrLf & " and (NOT EXISTS"
            MSG = MSG & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            MSG = MSG & vbCrLf & "  WHERE"
            MSG = MSG & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            MSG = MSG & vbCrLf & " and B.idsede =  P.idsede"
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            MSG = MSG & vbCrLf & " or"
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            MSG = MSG & vbCrLf & " )))  "
        End If

        ' The filter is on idprogettorendiconto, the same column the first branch joins to
        ' progetti, not on idprogetto.
        If Not IsNothing.IsNt(C_Progetto) Then
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            MSG = MSG & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            ' The entry is kept only when its idprogettorendiconto is listed in AreaBilProgetti
            ' for the current Id_Area.
            MSG = MSG & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            MSG = MSG & vbCrLf & " where IdAreaBil =" & Id_Area
            MSG = MSG & vbCrLf & " and  "
            MSG = MSG & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            MSG = MSG & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            MSG = MSG & vbCrLf & " and ( EXISTS"

            MSG = MSG & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "

            MSG = MSG & vbCrLf & "    WHERE"
            MSG = MSG & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            MSG = MSG & vbCrLf & "       and ("
            ' LIKE is used with quotes doubled, so a C_Donor without % or _ matches a financer
            ' name exactly, and any % or _ it contains acts as a wildcard.
            MSG = MSG & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            MSG = MSG & vbCrLf & "   )))  "
        End If

        MSG = MSG & vbCrLf & " GROUP BY "

        ' Without C_Progetto, different projects that share the same short title are summed into
        ' one row; idsedecompetenza further splits rows only when C_Sede is given.
        MSG = MSG & vbCrLf & " Progetti.titolobreve "
        If Not IsNothing.IsNt(C_Progetto) Then MSG = MSG & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", P.idsedecompetenza"
        ' Groups whose debits and credits cancel out are dropped from the view.
        MSG = MSG & vbCrLf & " having not Sum(DValuta-AValuta)=0 "

        ' The second branch groups mastro 1 and 4 entries with idprogetto 10000001 by account
        ' classification. UNION, not UNION ALL, also removes rows that are identical in every
        ' column across branches.
        MSG = MSG & vbCrLf & " UNION SELECT  TOP (100) PERCENT "
        MSG = MSG & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        MSG = MSG & vbCrLf & "'" & DataIni & "' as Inizio , "
        MSG = MSG & vbCrLf & "'" & DataFin & "' as Fine , "
        ' Classification columns come from OrdineBilancio and gruppicoge. GruppiCogeRiclCee is
        ' LEFT JOINed, so Conto is NULL when no reclassification row matches.
        MSG = MSG & vbCrLf & " OrdineBilancio.Ordine, "
        MSG = MSG & vbCrLf & " OrdineBilancio.IDMacro, "
        MSG = MSG & vbCrLf & " gruppicoge.IdGruppi, "
        MSG = MSG & vbCrLf & " OrdineBilancio.Natura, "
        MSG = MSG & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        MSG = MSG & vbCrLf & " gruppicoge.Gruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.Sottogruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        MSG = MSG & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        MSG = MSG & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        If Not IsNothing.IsNt(C_Progetto) Then MSG = MSG & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", P.idsedecompetenza"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", " & C_Sede & " as Id_Sede"
        ' Donor
        If Not IsNothing.IsNt(C_Donor) Then MSG = MSG & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        ' Stato
        If Not IsNothing.IsNt(C_Stato) Then MSG = MSG & vbCrLf & ", " & C_Stato & " as IdStato"

        If Not IsNothing.IsNt(Id_Area) Then
            MSG = MSG & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        MSG = MSG & vbCrLf & " FROM "
        MSG = MSG & vbCrLf & "        conti INNER JOIN"
        MSG = MSG & vbCrLf & "        OrdineBilancio INNER JOIN"
        MSG = MSG & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        MSG = MSG & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' This branch and the third do not join progetti, so they carry no project title.
        MSG = MSG & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "

        MSG = MSG & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        MSG = MSG & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        MSG = MSG & vbCrLf & " WHERE "

        ' The parentheses group both mastro alternatives before the trailing "and", so the date
        ' and later filters apply to both alternatives.
        MSG = MSG & vbCrLf & " ((conti.idmastro = 1  and  "
        MSG = MSG & vbCrLf & " P.idprogetto=10000001)  or "
        MSG = MSG & vbCrLf & " ( conti.idmastro = 4 and  "
        MSG = MSG & vbCrLf & " P.idprogetto=10000001))  and "

        MSG = MSG & vbCrLf & " P.DataTransazione Between "
        MSG = MSG & StringaData(DataIni)
        MSG = MSG & vbCrLf & " And "

        MSG = MSG & StringaData(DataFin)
        ' Nuova Gestione degli stati
        If Not IsNothing.IsNt(C_Stato) Then

            If Check7 = 0 And Escluso = False Then

                ' Bilancio Stato
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    MSG = MSG & vbCrLf & " and "
                    MSG = MSG & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    MSG = MSG & vbCrLf & " and "
                    MSG = MSG & vbCrLf & StringaUtile
                End If
            End If

        Else

            ' Verione Vecchia
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    MSG = MSG & vbCrLf & " and ("
                    MSG = MSG & vbCrLf & " P.idsedeamm= " & C_Sede
                    MSG = MSG & vbCrLf & "   )"
                Else
                    MSG = MSG & vbCrLf & " and ("
                    MSG = MSG & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        MSG = MSG & vbCrLf & "  Or "
                        MSG = MSG & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    MSG = MSG & vbCrLf & "   )"
                End If
            End If
        End If
        ' Nuove parti
        If Escluso = True Then
            MSG = MSG & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        If Check3 = 1 Then
            MSG = MSG & vbCrLf & " and ( EXISTS"
            MSG = MSG & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            MSG = MSG & vbCrLf & "  WHERE"
            MSG = MSG & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            MSG = MSG & vbCrLf & " and B.idsede =  P.idsede"
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoApertura()
            MSG = MSG & vbCrLf & " )))  "
        Else
            MSG = MSG & vbCrLf & " and (NOT EXISTS"
            MSG = MSG & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            MSG = MSG & vbCrLf & "  WHERE"
            MSG = MSG & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            MSG = MSG & vbCrLf & " and B.idsede =  P.idsede"
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            MSG = MSG & vbCrLf & " or"
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            MSG = MSG & vbCrLf & " )))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            MSG = MSG & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            MSG = MSG & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            MSG = MSG & vbCrLf & " where IdAreaBil =" & Id_Area
            MSG = MSG & vbCrLf & " and  "
            MSG = MSG & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            MSG = MSG & vbCrLf & "  ) "


        End If
        If Not IsNothing.IsNt(C_Donor) Then
            MSG = MSG & vbCrLf & " and ( EXISTS"

            MSG = MSG & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "

            MSG = MSG & vbCrLf & "    WHERE"
            MSG = MSG & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            MSG = MSG & vbCrLf & "       and ("
            MSG = MSG & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            MSG = MSG & vbCrLf & "   )))  "
        End If

        ' Every selected column that is neither aggregated nor constant must appear here,
        ' mirroring the SELECT list of this branch.
        MSG = MSG & vbCrLf & " GROUP BY "


        MSG = MSG & vbCrLf & " OrdineBilancio.Ordine, "
        MSG = MSG & vbCrLf & " OrdineBilancio.IDMacro, "
        MSG = MSG & vbCrLf & " gruppicoge.IdGruppi, "
        MSG = MSG & vbCrLf & " OrdineBilancio.Natura, "
        MSG = MSG & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        MSG = MSG & vbCrLf & " gruppicoge.Gruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.Sottogruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.BudgetItem, "
        MSG = MSG & vbCrLf & " gruppicoge.Dettagli "
        If Not IsNothing.IsNt(C_Progetto) Then MSG = MSG & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", P.idsedecompetenza"
        MSG = MSG & vbCrLf & " having not Sum(DValuta-AValuta)=0 "


        ' The third branch covers mastro 2, 3 and above 4 with no idprogetto restriction; mastro 1
        ' and 4 appear only in the earlier branches.
        MSG = MSG & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        MSG = MSG & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        MSG = MSG & vbCrLf & "'" & DataIni & "' as Inizio , "
        MSG = MSG & vbCrLf & "'" & DataFin & "' as Fine , "
        MSG = MSG & vbCrLf & " OrdineBilancio.Ordine, "
        MSG = MSG & vbCrLf & " OrdineBilancio.IDMacro, "
        MSG = MSG & vbCrLf & " gruppicoge.IdGruppi, "
        MSG = MSG & vbCrLf & " OrdineBilancio.Natura, "
        MSG = MSG & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        MSG = MSG & vbCrLf & " gruppicoge.Gruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.Sottogruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        MSG = MSG & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        MSG = MSG & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "

        If Not IsNothing.IsNt(C_Progetto) Then MSG = MSG & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", P.idsedecompetenza"

        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", " & C_Sede & " as Id_Sede"
        ' Donor
        If Not IsNothing.IsNt(C_Donor) Then MSG = MSG & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        ' Stato
        If Not IsNothing.IsNt(C_Stato) Then MSG = MSG & vbCrLf & ", " & C_Stato & " as IdStato"

        If Not IsNothing.IsNt(Id_Area) Then
            MSG = MSG & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        MSG = MSG & vbCrLf & " FROM "
        MSG = MSG & vbCrLf & "        conti INNER JOIN"
        MSG = MSG & vbCrLf & "        OrdineBilancio INNER JOIN"
        MSG = MSG & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        MSG = MSG & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        MSG = MSG & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "

        MSG = MSG & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        MSG = MSG & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        MSG = MSG & vbCrLf & " WHERE "

        MSG = MSG & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "

        MSG = MSG & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' The lower date bound differs here. If DataIni falls in an earlier year than
        ' F_DataEsercizio(), DataIni is used; if it is in the same or a later year, the bound
        ' becomes F_DataEsercizio() itself, so these balances start from that date rather than
        ' from DataIni.
        If DateAndTime.Year(DataIni) < DateAndTime.Year(F_DataEsercizio()) Then
            MSG = MSG & StringaData(DataIni)
        Else
            MSG = MSG & StringaData(F_DataEsercizio())
        End If
        ' The upper bound is always DataFin, as in the other branches.
        MSG = MSG & vbCrLf & " AND " & StringaData(DataFin)
        MSG = MSG & vbCrLf & " )"
        ' Nuova Gestione degli stati
        If Not IsNothing.IsNt(C_Stato) Then

            If Check7 = 0 And Escluso = False Then

                ' Bilancio Stato
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    MSG = MSG & vbCrLf & " and "
                    MSG = MSG & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    MSG = MSG & vbCrLf & " and "
                    MSG = MSG & vbCrLf & StringaUtile
                End If
            End If

        Else

            ' Verione Vecchia
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    MSG = MSG & vbCrLf & " and ("
                    MSG = MSG & vbCrLf & " P.idsedeamm= " & C_Sede
                    MSG = MSG & vbCrLf & "   )"
                Else
                    MSG = MSG & vbCrLf & " and ("
                    MSG = MSG & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        MSG = MSG & vbCrLf & "  Or "
                        MSG = MSG & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    MSG = MSG & vbCrLf & "   )"
                End If
            End If
        End If
        ' Nuove parti
        If Escluso = True Then
            MSG = MSG & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        If Check3 = 1 Then
            MSG = MSG & vbCrLf & " and ( EXISTS"
            MSG = MSG & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            MSG = MSG & vbCrLf & "  WHERE"
            MSG = MSG & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            MSG = MSG & vbCrLf & " and B.idsede =  P.idsede"
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoApertura()
            MSG = MSG & vbCrLf & " )))  "
        Else
            MSG = MSG & vbCrLf & " and (NOT EXISTS"
            MSG = MSG & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            MSG = MSG & vbCrLf & "  WHERE"
            MSG = MSG & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            MSG = MSG & vbCrLf & " and B.idsede =  P.idsede"
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            MSG = MSG & vbCrLf & " or"
            MSG = MSG & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            MSG = MSG & vbCrLf & " )))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            MSG = MSG & vbCrLf & " and ("
            MSG = MSG & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            MSG = MSG & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            MSG = MSG & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            MSG = MSG & vbCrLf & " where IdAreaBil =" & Id_Area
            MSG = MSG & vbCrLf & " and  "
            MSG = MSG & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            MSG = MSG & vbCrLf & "  ) "


        End If
        If Not IsNothing.IsNt(C_Donor) Then
            MSG = MSG & vbCrLf & " and ( EXISTS"

            MSG = MSG & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "

            MSG = MSG & vbCrLf & "    WHERE"
            MSG = MSG & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            MSG = MSG & vbCrLf & "       and ("
            MSG = MSG & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            MSG = MSG & vbCrLf & "   )))  "
        End If

        MSG = MSG & vbCrLf & " GROUP BY "


        MSG = MSG & vbCrLf & " OrdineBilancio.Ordine, "
        MSG = MSG & vbCrLf & " OrdineBilancio.IDMacro, "
        MSG = MSG & vbCrLf & " gruppicoge.IdGruppi, "
        MSG = MSG & vbCrLf & " OrdineBilancio.Natura, "
        MSG = MSG & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        MSG = MSG & vbCrLf & " gruppicoge.Gruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.Sottogruppi, "
        MSG = MSG & vbCrLf & " gruppicoge.BudgetItem, "
        MSG = MSG & vbCrLf & " gruppicoge.Dettagli"
        If Not IsNothing.IsNt(C_Progetto) Then MSG = MSG & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then MSG = MSG & vbCrLf & ", P.idsedecompetenza"
        MSG = MSG & vbCrLf & " having not Sum(DValuta-AValuta)=0 "

        ' This closes the parenthesis opened by the CREATE VIEW header.
        MSG = MSG & vbCrLf & " ) "

        On Error GoTo 0

        ' The statement runs on the shared connection cn; callers read the results by querying
        ' EstrazioneBilancioRpt afterwards.
        cn.Execute(MSG)

        ' Exit Sub keeps the success path from falling into the handler label below.
        Exit Sub
errore:
        ' Any failing statement before the CREATE is skipped and execution continues. If the
        ' CREATE fails, the view stays dropped and the error reaches the caller.
        Resume Next

    End Sub
End Module
