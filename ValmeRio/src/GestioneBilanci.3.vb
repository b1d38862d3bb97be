' Rebuilds the database view EstrazioneBilancioRpt from the selection passed to
' StampaBilancioValPdC. The procedure first drops the old view, passing over any error. It then
' builds one CREATE VIEW text made of two grouped SELECTs joined by UNION: one over accounts with
' idmastro 1 or 4 for the requested period, and one over the other idmastro values, whose start
' date may move to F_DataEsercizio. Both halves apply the same site, state, opening or closing,
' project, area and donor filters. These come from the parameters and from module-level Escluso,
' Id_Area and NomeContabilità. The finished text goes to cn.Execute, and its errors reach the
' caller.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Every parameter is ByRef, but none is assigned here, so callers see no change. Check7 is
    ''' tested as 0 in the state branch and as 1 in the site branch, so any other value takes the
    ''' SediBilSoloAmm path for a state but the competence path for a site.
    ''' </summary>
    Public Sub StampaBilancioValPdC(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double _
                                    , ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer _
                                    , ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer _
                                     , ByRef Check2 As Integer, ByRef Check7 As Integer)
        'bilancio Per estero
        If IsNothing.IsNt(CType(DataIni, Object)) Then Exit Sub
        ' Missing period bounds or a missing currency stop the procedure before the drop, so the
        ' previous view is left as it was.
        If IsNothing.IsNt(CType(DataFin, Object)) Then Exit Sub
        If IsNothing.IsNt(CType(IsoValuta, Object)) Then Exit Sub

        ' From here every runtime error jumps to Errore0, which resumes at the next statement: the
        ' failing statement is skipped and the build goes on. This lets the drop fail harmlessly
        ' when the view does not exist yet.
        On Error GoTo Errore0
        Dim VistaDaAzzerare As String
        ' The drop must come first because CREATE VIEW fails when a view of that name already
        ' exists; the same variable is then reused for the create text.
        VistaDaAzzerare = "drop view EstrazioneBilancioRpt "
        ModuliUniversali.EseguiSqlComm(VistaDaAzzerare)

        ' Escluso is module-level state, reset on each call before being set from Check1, so a
        ' value left by an earlier call does not carry over.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        ' The whole definition sits inside the parenthesis opened here and closed after the second
        ' GROUP BY.
        VistaDaAzzerare = "Create view EstrazioneBilancioRpt as ("
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Currency and both dates become constant text columns; single quotes in IsoValuta are
        ' doubled so the literal stays closed.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use the Date's default string conversion, which follows the current
        ' culture, while the WHERE clause formats the same dates through StringaData.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "'" & DataIni & "' as Inizio , "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "'" & DataFin & "' as Fine , "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Ordine, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.IDMacro, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.IdGruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Natura, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Gruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Sottogruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' Saldo is the debit minus credit sum over each group: lines of 100.00 debit and 30.00
        ' credit in one group give 70.00, held to two decimals by the cast.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idprogettorendiconto"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedecompetenza"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedeamm"
        ' Each optional column appears only when its value is set. The second SELECT repeats the
        ' same four tests in the same order, which keeps both halves of the UNION at the same
        ' number and order of columns.
        If Not IsNothing.IsNt(CType(C_Sede, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(CType(C_Donor, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' Id_Area is module-level state, not a parameter, so its value at call time decides
        ' whether the area column and the area filter appear in both halves.
        If Not IsNothing.IsNt(CType(Id_Area, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " FROM "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        conti INNER JOIN"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        OrdineBilancio INNER JOIN"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità is pasted in unquoted as the table joined as P and as B in the
        ' subqueries below, so it must hold a usable table name.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' The LEFT join keeps accounts with no GruppiCogeRiclCee match; for them Conto is NULL,
        ' and they still group and sum.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " WHERE "
        ' This half takes only idmastro 1 or 4 over DataIni to DataFin; the second half takes 2, 3
        ' and anything above 4, so idmastro values below 1 match neither half.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.DataTransazione Between "
        VistaDaAzzerare = VistaDaAzzerare & StringaData(DataIni)
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " And "
        VistaDaAzzerare = VistaDaAzzerare & StringaData(DataFin)
        ' When C_Stato is set, it decides the site filter through SediBilAmm or SediBilSoloAmm,
        ' and C_Sede is not used as a filter here, though it may still be output as Id_Sede.
        If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
            If Check7 = 0 And Not Escluso Then
                If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and "
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and "
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' With C_Sede 5, Escluso False, Check7 0 and Check2 0, this adds "and (
            ' P.idsedecompetenza= 5 Or P.idsedeamm= 5 )". Check2 1 drops the Or part, and Escluso
            ' or Check7 1 matches on idsedeamm alone.
            If Not IsNothing.IsNt(CType(C_Sede, Object)) Then
                If Escluso Or Check7 = 1 Then
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idsedeamm= " & C_Sede
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )"
                Else
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idsedecompetenza= " & C_Sede

                    If Not Check2 = 1 Then
                        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  Or "
                        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If

                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )"
                End If
            End If
        End If
        ' The ESoloLocoRifatta text is appended directly, with no "and" or line break added here,
        ' and it receives C_Sede even when C_Stato drove the site filter above.
        If Escluso Then
            VistaDaAzzerare = VistaDaAzzerare & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If
        ' Check3 1 keeps only postings whose transaction, matched on NumeroTransazione and idsede,
        ' has a line on the Id_contoApertura account. Otherwise it drops postings of any
        ' transaction that has a line on either closing account. The test applies to the whole
        ' transaction, not only to the single line.
        If Check3 = 1 Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ( EXISTS"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  WHERE"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and B.idsede =  P.idsede"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " b.idconto = " & Id_contoApertura()
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " )))  "
        Else
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and (NOT EXISTS"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  WHERE"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and B.idsede =  P.idsede"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " or"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " )))  "
        End If
        ' When a project and an area are both given, both conditions apply together to the same
        ' idprogettorendiconto column.
        If Not IsNothing.IsNt(CType(C_Progetto, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )"
        End If
        ' A posting passes the area filter only when its idprogettorendiconto is listed in
        ' AreaBilProgetti under Id_Area.
        If Not IsNothing.IsNt(CType(Id_Area, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " where IdAreaBil =" & Id_Area
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and  "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(CType(C_Donor, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ( EXISTS"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "    WHERE"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "       and ("
            ' The donor is matched with LIKE, so % or _ in C_Donor act as wildcards, and a name
            ' without them must match exactly; doubled quotes keep the name inside the literal.
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )))  "
        End If
        ' Every selected column except Saldo and the constant ones is listed here, so a new
        ' non-aggregated column in the SELECT needs an entry here too, or CREATE VIEW fails.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " GROUP BY "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Ordine, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.IDMacro, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.IdGruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Natura, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Gruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Sottogruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.BudgetItem, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Dettagli "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idprogettorendiconto"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedecompetenza"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedeamm"

        ' UNION rather than UNION ALL, so a row that is identical in every column, Saldo included,
        ' in both halves appears once in the view.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "'" & DataIni & "' as Inizio , "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "'" & DataFin & "' as Fine , "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Ordine, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.IDMacro, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.IdGruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Natura, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Gruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Sottogruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idprogettorendiconto"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedecompetenza"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedeamm"
        If Not IsNothing.IsNt(CType(C_Sede, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(CType(C_Donor, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNothing.IsNt(CType(Id_Area, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " FROM "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        conti INNER JOIN"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        OrdineBilancio INNER JOIN"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " WHERE "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " ( P.DataTransazione BETWEEN "

        ' The start of this half depends only on years. With F_DataEsercizio in 2023, DataIni
        ' 15/03/2022 is kept, but DataIni 15/03/2023 is replaced by F_DataEsercizio, so the range
        ' starts there whether that date falls before or after DataIni.
        If Year(DataIni) < Year(Funzioni_datadefinitiva.F_DataEsercizio) Then
            VistaDaAzzerare = VistaDaAzzerare & StringaData(DataIni)
        Else
            VistaDaAzzerare = VistaDaAzzerare & StringaData(F_DataEsercizio)
        End If
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " AND " & StringaData(DataFin)
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " )"
        ' The filters from here to the GROUP BY repeat the first half step for step, so a change
        ' to one half must be made in the other to keep the two halves selecting on the same
        ' basis.
        If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
            If Check7 = 0 And Not Escluso Then
                If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and "
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(CType(C_Stato, Object)) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and "
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNothing.IsNt(CType(C_Sede, Object)) Then
                If Escluso Or Check7 = 1 Then
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idsedeamm= " & C_Sede
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )"
                Else
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  Or "
                        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso Then
            VistaDaAzzerare = VistaDaAzzerare & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If
        If Check3 = 1 Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ( EXISTS"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  WHERE"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and B.idsede =  P.idsede"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " b.idconto = " & Id_contoApertura()
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " )))  "
        Else
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and (NOT EXISTS"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  WHERE"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and B.idsede =  P.idsede"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " or"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " )))  "
        End If
        If Not IsNothing.IsNt(CType(C_Progetto, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(CType(Id_Area, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " where IdAreaBil =" & Id_Area
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and  "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(CType(C_Donor, Object)) Then
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " and ( EXISTS"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "    WHERE"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "       and ("
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "   )))  "
        End If
        ' This lists the same columns as the first GROUP BY; as there, any new non-aggregated
        ' column in this SELECT needs an entry here.
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " GROUP BY "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Ordine, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.IDMacro, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.IdGruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " OrdineBilancio.Natura, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Gruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Sottogruppi, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.BudgetItem, "
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " gruppicoge.Dettagli"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idprogettorendiconto"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedecompetenza"
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & ", P.idsedeamm"

        ' Closes the parenthesis opened after "Create view EstrazioneBilancioRpt as".
        VistaDaAzzerare = VistaDaAzzerare & vbCrLf & " ) "

        ' An error in the create is not passed over, so it is raised to the caller.
        ' If the create fails after a successful drop, no view remains.
        On Error GoTo 0
        cn.Execute(VistaDaAzzerare)
        ' This keeps normal flow from falling into the handler, where Resume Next with no active
        ' error would itself raise an error.
        Exit Sub

Errore0:
        ' The handler is reached only while On Error GoTo Errore0 is active, which means during
        ' the drop and the building of the text, not during cn.Execute.
        Resume Next
    End Sub

End Module
