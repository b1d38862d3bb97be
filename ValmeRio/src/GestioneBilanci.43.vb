' Rebuilds the database view EstrazioneBilancioRpt for a balance report that labels costs as
' direct or indirect. The old view is dropped, a CREATE VIEW text made of three SELECTs joined by
' UNION is built, and that text is run through EseguiSqlComm. Each branch reads the ledger table
' named in NomeContabilità (alias P), joins it to conti, OrdineBilancio, gruppicoge and
' GruppiCogeRiclCee, and sums deposits minus withdrawals per group. All three branches apply the
' same seat or state, opening/closing, project, area and donor filters, which depend on the
' parameters and on the shared Id_Area, Id_LinguaClient, Escluso and StringaUtile values. Anything
' that reads the view has to run after this method.
Partial Module GestioneBilanci

#Region "Prospetto Personalizzato"

#Region "CD PD-P  e Riclassificati "

    ''' <summary>
    ''' Parameters are passed ByRef but none is assigned here, so callers see no change. Check1 sets
    ''' Escluso, Check2 and Check7 choose the seat columns used for filtering, and Check3 switches
    ''' between opening and closing entries.
    ''' </summary>
    Public Sub StampaBilancioPdCVerificaProCD(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double,
                                ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String,
                                ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' If either date or the currency code is missing, the method returns before the drop, so
        ' the existing view is left as it was.
        If IsNothing.IsNt(DataIni) Then
            Exit Sub
        End If

        If IsNothing.IsNt(DataFin) Then
            Exit Sub
        End If


        If IsNothing.IsNt(IsoValuta) Then
            Exit Sub
        End If

        ' The handler below resumes at the statement after the one that failed. If the drop raises
        ' an error, for example because the view does not exist yet, the rebuild still goes on.
        On Error GoTo PROVA
        ' The view is dropped first because a CREATE VIEW on a name that is already taken would
        ' fail.
        Dim scrivi1 As String = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(scrivi1)

        ' Escluso is module-level state, so it must be reset on every call. Without the reset, a
        ' previous call's Check1 = 1 would carry over. Later code uses it to pick the seat filter
        ' and to append ESoloLocoRifatta.
        Escluso = False
        If Check1 = 1 Then
            Escluso = True
        End If

        ' First branch: cost rows (mastro 4) that belong to real projects. They are collapsed to
        ' one line per project short title, with constant group labels and Ordine 2.
        scrivi1 = "Create view EstrazioneBilancioRpt as ("
        scrivi1 = scrivi1 & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Quotes in the currency code are doubled so that the SQL literal stays closed. The same
        ' is done later for the donor name.
        scrivi1 = scrivi1 & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use Visual Basic's default Date-to-String conversion and are only output
        ' columns. The actual date filter is built with StringaData further down.
        scrivi1 = scrivi1 & vbCrLf & "'" & DataIni & "' as Inizio , "
        scrivi1 = scrivi1 & vbCrLf & "'" & DataFin & "' as Fine , "
        scrivi1 = scrivi1 & vbCrLf & " 2 as Ordine, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.IDMacro, "
        scrivi1 = scrivi1 & vbCrLf & " 'B' as IdGruppi, "

        ' The constant labels are in English only when Id_LinguaClient is "EN". Any other value,
        ' including empty, gets the Italian labels.
        If Id_LinguaClient = "EN" Then
            scrivi1 = scrivi1 & vbCrLf & " 'Expenditures for cofin-projects' as Natura, "
            scrivi1 = scrivi1 & vbCrLf & " 'B.' AS IdGruppoC, "
            scrivi1 = scrivi1 & vbCrLf & "  'Expenditures for cofin-projects' as  Conto, "
            scrivi1 = scrivi1 & vbCrLf & "  'Expenditures for cofin-projects' as  Mastro, "
            scrivi1 = scrivi1 & vbCrLf & " 'Expenditures for cofin-projects' as Gruppi, "
            scrivi1 = scrivi1 & vbCrLf & " 'Expenditures for cofin-projects' as Sottogruppi, "
        Else
            scrivi1 = scrivi1 & vbCrLf & " 'Oneri Progetto' as Natura, "
            scrivi1 = scrivi1 & vbCrLf & " 'B.' AS IdGruppoC, "
            scrivi1 = scrivi1 & vbCrLf & "  'Oneri Progetto' As Conto,"
            scrivi1 = scrivi1 & vbCrLf & "  'Oneri Progetti'As Mastro, "
            scrivi1 = scrivi1 & vbCrLf & " 'Oneri Progetto' as Gruppi, "
            scrivi1 = scrivi1 & vbCrLf & " 'Oneri Progetto' as Sottogruppi, "

        End If

        scrivi1 = scrivi1 & vbCrLf & " 'B' as Contoreport, "
        scrivi1 = scrivi1 & vbCrLf & " Progetti.titolobreve AS NomeConto, "
        ' Saldo is the net movement. For example, deposits of 150.00 and withdrawals of 40.00 give
        ' 110.00, cast to decimal(18, 2).
        scrivi1 = scrivi1 & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        ' Each optional column added to the SELECT must also be added to every other branch in the
        ' same order. UNION needs matching column counts, and P columns must also appear in GROUP
        ' BY.
        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idprogettorendiconto"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idsedecompetenza"
        End If

        ' The seat, donor, state and area filters are echoed back as constant columns, so a report
        ' on the view can show the selection that produced it.
        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            scrivi1 = scrivi1 & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' Id_Area is module-level state, not a parameter. It adds both a column and an
        ' AreaBilProgetti filter in every branch.
        If Not IsNothing.IsNt(Id_Area) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        scrivi1 = scrivi1 & vbCrLf & ", gruppicoge.CDir "
        ' CD is empty unless IDMacro is 4. For IDMacro 4, CDir = 1 gives 'C.Diretti' and any other
        ' CDir value, including NULL, gives 'C.Indiretti'.
        scrivi1 = scrivi1 & vbCrLf & ", IIF (OrdineBilancio.IDMacro<>4, '', IIF( gruppicoge.CDir=1 , 'C.Diretti', 'C.Indiretti' )) as CD "

        scrivi1 = scrivi1 & vbCrLf & " FROM "
        scrivi1 = scrivi1 & vbCrLf & "        conti INNER JOIN"
        scrivi1 = scrivi1 & vbCrLf & "        OrdineBilancio INNER JOIN"
        scrivi1 = scrivi1 & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        scrivi1 = scrivi1 & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name is inserted as it is, so NomeContabilità must hold a valid table
        ' or view name before this method runs.
        scrivi1 = scrivi1 & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' LEFT JOIN keeps ledger rows whose project id has no match in progetti. Those rows are
        ' grouped under a NULL title.
        scrivi1 = scrivi1 & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto "
        scrivi1 = scrivi1 & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        scrivi1 = scrivi1 & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        scrivi1 = scrivi1 & vbCrLf & " WHERE "
        scrivi1 = scrivi1 & vbCrLf & " ( conti.idmastro = 4) and  "
        ' The condition is strictly greater than 10000001. Rows with project 10000001 are taken by
        ' the second branch, so mastro 4 rows are never counted twice.
        scrivi1 = scrivi1 & vbCrLf & "( P.idprogetto > 10000001) and "
        scrivi1 = scrivi1 & vbCrLf & " P.DataTransazione Between "
        ' StringaData turns each date into the SQL literal for the BETWEEN range. Both bounds are
        ' inclusive.
        scrivi1 = scrivi1 & StringaData(DataIni)
        scrivi1 = scrivi1 & vbCrLf & " And "
        scrivi1 = scrivi1 & StringaData(DataFin)
        ' A state takes priority over a seat. When C_Stato is set, the C_Sede branch below is not
        ' used for filtering, though C_Sede is still output as Id_Sede.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    ' SediBilAmm is used when neither Check7 nor Check1 is set. SediBilSoloAmm is
                    ' used otherwise. Either one builds the condition on alias P, and the result
                    ' is kept in the shared StringaUtile.
                    StringaUtile = SediBilAmm("P", C_Stato)
                    scrivi1 = scrivi1 & vbCrLf & " and "
                    scrivi1 = scrivi1 & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    scrivi1 = scrivi1 & vbCrLf & " and "
                    scrivi1 = scrivi1 & vbCrLf & StringaUtile
                End If

            End If
        Else
            ' With Check1 or Check7 set, only the administrative seat is compared. Otherwise the
            ' competence seat is compared, and the administrative seat is accepted too unless
            ' Check2 is 1.
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    scrivi1 = scrivi1 & vbCrLf & " and ("
                    scrivi1 = scrivi1 & vbCrLf & " P.idsedeamm= " & C_Sede
                    scrivi1 = scrivi1 & vbCrLf & "   )"
                Else
                    scrivi1 = scrivi1 & vbCrLf & " and ("
                    scrivi1 = scrivi1 & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    ' Example: C_Sede = 5 and Check2 = 0 produce "and ( P.idsedecompetenza= 5 Or
                    ' P.idsedeamm= 5 )". With Check2 = 1, only the competence seat is tested.
                    If Check2 <> 1 Then
                        scrivi1 = scrivi1 & vbCrLf & "  Or "
                        scrivi1 = scrivi1 & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    scrivi1 = scrivi1 & vbCrLf & "   )"
                End If
            End If
        End If

        ' The returned text is appended directly with no " and " added here, so ESoloLocoRifatta
        ' must return its own connector.
        If Escluso = True Then
            scrivi1 = scrivi1 & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        ' With Check3 = 1, a row is kept only if its transaction (same number and seat) also has a
        ' line on the opening account returned by Id_contoApertura().
        If Check3 = 1 Then
            scrivi1 = scrivi1 & vbCrLf & " and ( EXISTS"
            scrivi1 = scrivi1 & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            scrivi1 = scrivi1 & vbCrLf & "  WHERE"
            scrivi1 = scrivi1 & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            scrivi1 = scrivi1 & vbCrLf & " and B.idsede =  P.idsede"
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoApertura()
            scrivi1 = scrivi1 & vbCrLf & " )))  "
        Else
            ' Otherwise, a row is dropped when its transaction has a line on either closing
            ' account, so closing entries do not distort the period balances.
            scrivi1 = scrivi1 & vbCrLf & " and (NOT EXISTS"
            scrivi1 = scrivi1 & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            scrivi1 = scrivi1 & vbCrLf & "  WHERE"
            scrivi1 = scrivi1 & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            scrivi1 = scrivi1 & vbCrLf & " and B.idsede =  P.idsede"
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            scrivi1 = scrivi1 & vbCrLf & " or"
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            scrivi1 = scrivi1 & vbCrLf & " )))  "
        End If


        ' C_Progetto filters on the reporting project (idprogettorendiconto), not on P.idprogetto,
        ' which is the column the branch split uses.
        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            scrivi1 = scrivi1 & vbCrLf & "   )"
        End If

        ' A row passes when its reporting project is listed in AreaBilProgetti for the current
        ' area.
        If Not IsNothing.IsNt(Id_Area) Then
            scrivi1 = scrivi1 & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            scrivi1 = scrivi1 & vbCrLf & " where IdAreaBil =" & Id_Area
            scrivi1 = scrivi1 & vbCrLf & " and  "
            scrivi1 = scrivi1 & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            scrivi1 = scrivi1 & vbCrLf & "  ) "
        End If

        ' A row passes when its reporting project's funder name matches C_Donor.
        If Not IsNothing.IsNt(C_Donor) Then
            scrivi1 = scrivi1 & vbCrLf & " and ( EXISTS"
            scrivi1 = scrivi1 & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            scrivi1 = scrivi1 & vbCrLf & "    WHERE"
            scrivi1 = scrivi1 & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            scrivi1 = scrivi1 & vbCrLf & "       and ("
            ' The donor text is used as a LIKE pattern. Without % or _ it must match the whole
            ' funder name, and any wildcards it contains are honoured.
            scrivi1 = scrivi1 & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            scrivi1 = scrivi1 & vbCrLf & "   )))  "
        End If
        ' Grouping by title and IDMacro, together with CDir, gives one line per project and cost
        ' type. Optional P columns are added because they appear in the SELECT.
        scrivi1 = scrivi1 & vbCrLf & " GROUP BY "
        scrivi1 = scrivi1 & vbCrLf & " Progetti.titolobreve "
        scrivi1 = scrivi1 & vbCrLf & ", OrdineBilancio.IDMacro "
        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idsedecompetenza"
        End If
        scrivi1 = scrivi1 & vbCrLf & ", gruppicoge.CDir "
        ' Groups whose net movement is exactly zero are left out. For example, 75.00 in and 75.00
        ' out produces no line.
        scrivi1 = scrivi1 & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "

      
        ' Second branch: rows booked on project 10000001 in mastro 1 or 4. Unlike the first
        ' branch, these keep their real reclassification labels.
        scrivi1 = scrivi1 & vbCrLf & " UNION SELECT  TOP (100) PERCENT "

        scrivi1 = scrivi1 & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        scrivi1 = scrivi1 & vbCrLf & "'" & DataIni & "' as Inizio , "
        scrivi1 = scrivi1 & vbCrLf & "'" & DataFin & "' as Fine , "
        ' Here Ordine and IdGruppi come from the tables instead of the constants 2 and 'B' used in
        ' the first branch.
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Ordine, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.IDMacro, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.IdGruppi, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Natura, "
        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "

        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.Conto, "
        ' Mastro is the name of the parent reclassification group. It is reached through the
        ' second alias EGCR and is NULL when no parent row exists.
        scrivi1 = scrivi1 & vbCrLf & " EGCR.Conto As Mastro, "

        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Gruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Sottogruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        scrivi1 = scrivi1 & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            scrivi1 = scrivi1 & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        scrivi1 = scrivi1 & vbCrLf & ", gruppicoge.CDir "
        scrivi1 = scrivi1 & vbCrLf & ", IIF (OrdineBilancio.IDMacro<>4, '', IIF( gruppicoge.CDir=1 , 'C.Diretti', 'C.Indiretti' )) as CD "

        scrivi1 = scrivi1 & vbCrLf & " FROM "
        scrivi1 = scrivi1 & vbCrLf & "        conti INNER JOIN"
        scrivi1 = scrivi1 & vbCrLf & "        OrdineBilancio INNER JOIN"
        scrivi1 = scrivi1 & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        scrivi1 = scrivi1 & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        scrivi1 = scrivi1 & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        scrivi1 = scrivi1 & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        scrivi1 = scrivi1 & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        ' Joining GruppiCogeRiclCee a second time on IdGruppoC within the same IDMacroContiCoge
        ' links each group to its parent entry.
        scrivi1 = scrivi1 & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        scrivi1 = scrivi1 & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"


        scrivi1 = scrivi1 & vbCrLf & " WHERE "


        ' Only project 10000001 is read here, for both mastro 1 and mastro 4.
        scrivi1 = scrivi1 & vbCrLf & " ((conti.idmastro = 1  and  "
        scrivi1 = scrivi1 & vbCrLf & " P.idprogetto=10000001)  or "
        scrivi1 = scrivi1 & vbCrLf & " ( conti.idmastro = 4 and  "
        scrivi1 = scrivi1 & vbCrLf & " P.idprogetto=10000001))  and "
        scrivi1 = scrivi1 & vbCrLf & " P.DataTransazione Between "
        scrivi1 = scrivi1 & StringaData(DataIni)
        scrivi1 = scrivi1 & vbCrLf & " And "
        scrivi1 = scrivi1 & StringaData(DataFin)
        ' The same state, seat and Escluso filters as in the first branch. Any change must be
        ' copied to all three branches to keep them consistent.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    scrivi1 = scrivi1 & vbCrLf & " and "
                    scrivi1 = scrivi1 & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    scrivi1 = scrivi1 & vbCrLf & " and "
                    scrivi1 = scrivi1 & vbCrLf & StringaUtile
                End If

            End If
        Else

            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    scrivi1 = scrivi1 & vbCrLf & " and ("
                    scrivi1 = scrivi1 & vbCrLf & " P.idsedeamm= " & C_Sede
                    scrivi1 = scrivi1 & vbCrLf & "   )"
                Else
                    scrivi1 = scrivi1 & vbCrLf & " and ("
                    scrivi1 = scrivi1 & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        scrivi1 = scrivi1 & vbCrLf & "  Or "
                        scrivi1 = scrivi1 & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    scrivi1 = scrivi1 & vbCrLf & "   )"
                End If
            End If
        End If


        ' As in the first branch, ESoloLocoRifatta is appended only when Check1 set Escluso.
        If Escluso = True Then
            scrivi1 = scrivi1 & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If


        ' The opening/closing rule repeats here with the same account ids.
        If Check3 = 1 Then
            scrivi1 = scrivi1 & vbCrLf & " and ( EXISTS"
            scrivi1 = scrivi1 & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            scrivi1 = scrivi1 & vbCrLf & "  WHERE"
            scrivi1 = scrivi1 & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            scrivi1 = scrivi1 & vbCrLf & " and B.idsede =  P.idsede"
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoApertura()
            scrivi1 = scrivi1 & vbCrLf & " )))  "
        Else
            scrivi1 = scrivi1 & vbCrLf & " and (NOT EXISTS"
            scrivi1 = scrivi1 & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            scrivi1 = scrivi1 & vbCrLf & "  WHERE"
            scrivi1 = scrivi1 & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            scrivi1 = scrivi1 & vbCrLf & " and B.idsede =  P.idsede"
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            scrivi1 = scrivi1 & vbCrLf & " or"
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            scrivi1 = scrivi1 & vbCrLf & " )))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            scrivi1 = scrivi1 & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            scrivi1 = scrivi1 & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            scrivi1 = scrivi1 & vbCrLf & " where IdAreaBil =" & Id_Area
            scrivi1 = scrivi1 & vbCrLf & " and  "
            scrivi1 = scrivi1 & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            scrivi1 = scrivi1 & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            scrivi1 = scrivi1 & vbCrLf & " and ( EXISTS"
            scrivi1 = scrivi1 & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            scrivi1 = scrivi1 & vbCrLf & "    WHERE"
            scrivi1 = scrivi1 & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            scrivi1 = scrivi1 & vbCrLf & "       and ("
            scrivi1 = scrivi1 & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            scrivi1 = scrivi1 & vbCrLf & "   )))  "
        End If
        scrivi1 = scrivi1 & vbCrLf & " GROUP BY "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Ordine, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.IDMacro, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.IdGruppi, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Natura, "
        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.Conto, "
        scrivi1 = scrivi1 & vbCrLf & " EGCR.Conto, "
        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.Conto, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Gruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.CDir, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Sottogruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.BudgetItem, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Dettagli "

        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idsedecompetenza"
        End If
        scrivi1 = scrivi1 & vbCrLf & ", gruppicoge.CDir "
        scrivi1 = scrivi1 & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "

     
        ' Third branch: accounts in mastro 2, 3 or above 4, with no project condition, labelled
        ' like the second branch.
        scrivi1 = scrivi1 & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "

        scrivi1 = scrivi1 & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        scrivi1 = scrivi1 & vbCrLf & "'" & DataIni & "' as Inizio , "
        scrivi1 = scrivi1 & vbCrLf & "'" & DataFin & "' as Fine , "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Ordine, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.IDMacro, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.IdGruppi, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Natura, "
        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "

        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.Conto, "
        scrivi1 = scrivi1 & vbCrLf & " EGCR.Conto As Mastro, "

        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Gruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Sottogruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        scrivi1 = scrivi1 & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            scrivi1 = scrivi1 & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            scrivi1 = scrivi1 & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        ' The constants 0 and '' stand in the positions of CDir and CD. This keeps the column
        ' count equal to the other branches, so these rows always get an empty CD.
        scrivi1 = scrivi1 & vbCrLf & ", 0, '' "

        scrivi1 = scrivi1 & vbCrLf & " FROM "
        scrivi1 = scrivi1 & vbCrLf & "        conti INNER JOIN"
        scrivi1 = scrivi1 & vbCrLf & "        OrdineBilancio INNER JOIN"
        scrivi1 = scrivi1 & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        scrivi1 = scrivi1 & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        scrivi1 = scrivi1 & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        scrivi1 = scrivi1 & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        scrivi1 = scrivi1 & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        scrivi1 = scrivi1 & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        scrivi1 = scrivi1 & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        scrivi1 = scrivi1 & vbCrLf & " WHERE "
        ' The mastro list excludes 1 and 4, so these rows never overlap with the project branches
        ' above.
        scrivi1 = scrivi1 & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        scrivi1 = scrivi1 & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' If DataIni falls in an earlier year than F_DataEsercizio(), the range starts at DataIni.
        ' If it is in the same or a later year, the range starts at F_DataEsercizio(), so it can
        ' begin before DataIni.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            scrivi1 = scrivi1 & StringaData(DataIni)
        Else
            scrivi1 = scrivi1 & StringaData(F_DataEsercizio())
        End If
        scrivi1 = scrivi1 & vbCrLf & " AND "
        scrivi1 = scrivi1 & StringaData(DataFin)
        scrivi1 = scrivi1 & vbCrLf & " )"
        ' This branch uses the same state and seat rules as the two above.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    scrivi1 = scrivi1 & vbCrLf & " and "
                    scrivi1 = scrivi1 & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    scrivi1 = scrivi1 & vbCrLf & " and "
                    scrivi1 = scrivi1 & vbCrLf & StringaUtile
                End If

            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    scrivi1 = scrivi1 & vbCrLf & " and ("
                    scrivi1 = scrivi1 & vbCrLf & " P.idsedeamm= " & C_Sede
                    scrivi1 = scrivi1 & vbCrLf & "   )"
                Else
                    scrivi1 = scrivi1 & vbCrLf & " and ("
                    scrivi1 = scrivi1 & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        scrivi1 = scrivi1 & vbCrLf & "  Or "
                        scrivi1 = scrivi1 & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    scrivi1 = scrivi1 & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then
            scrivi1 = scrivi1 & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If


        If Check3 = 1 Then
            scrivi1 = scrivi1 & vbCrLf & " and ( EXISTS"
            scrivi1 = scrivi1 & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            scrivi1 = scrivi1 & vbCrLf & "  WHERE"
            scrivi1 = scrivi1 & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            scrivi1 = scrivi1 & vbCrLf & " and B.idsede =  P.idsede"
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoApertura()
            scrivi1 = scrivi1 & vbCrLf & " )))  "
        Else
            scrivi1 = scrivi1 & vbCrLf & " and (NOT EXISTS"
            scrivi1 = scrivi1 & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            scrivi1 = scrivi1 & vbCrLf & "  WHERE"
            scrivi1 = scrivi1 & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            scrivi1 = scrivi1 & vbCrLf & " and B.idsede =  P.idsede"
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            scrivi1 = scrivi1 & vbCrLf & " or"
            scrivi1 = scrivi1 & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            scrivi1 = scrivi1 & vbCrLf & " )))  "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & " and ("
            scrivi1 = scrivi1 & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            scrivi1 = scrivi1 & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            scrivi1 = scrivi1 & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            scrivi1 = scrivi1 & vbCrLf & " where IdAreaBil =" & Id_Area
            scrivi1 = scrivi1 & vbCrLf & " and  "
            scrivi1 = scrivi1 & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            scrivi1 = scrivi1 & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            scrivi1 = scrivi1 & vbCrLf & " and ( EXISTS"
            scrivi1 = scrivi1 & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            scrivi1 = scrivi1 & vbCrLf & "    WHERE"
            scrivi1 = scrivi1 & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            scrivi1 = scrivi1 & vbCrLf & "       and ("
            scrivi1 = scrivi1 & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            scrivi1 = scrivi1 & vbCrLf & "   )))  "
        End If
        scrivi1 = scrivi1 & vbCrLf & " GROUP BY "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Ordine, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.IDMacro, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.IdGruppi, "
        scrivi1 = scrivi1 & vbCrLf & " OrdineBilancio.Natura, "
        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "

        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.Conto, "
        scrivi1 = scrivi1 & vbCrLf & " EGCR.Conto, "


        scrivi1 = scrivi1 & vbCrLf & " GruppiCogeRiclCee.Conto, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Gruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Sottogruppi, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.BudgetItem, "
        scrivi1 = scrivi1 & vbCrLf & " gruppicoge.Dettagli"
        If Not IsNothing.IsNt(C_Progetto) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            scrivi1 = scrivi1 & vbCrLf & ", P.idsedecompetenza"
        End If
        scrivi1 = scrivi1 & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "
        ' The closing parenthesis ends the "as (" opened at the start. It must stay last for the
        ' CREATE VIEW text to be complete.
        scrivi1 = scrivi1 & vbCrLf & " ) "

        ' The handler is set again before the final run. If the statement fails, the method still
        ' returns normally and the view stays dropped.
        On Error GoTo PROVA
        ' The view is created only here, so callers must not query EstrazioneBilancioRpt until
        ' this line has run.
        EseguiSqlComm(scrivi1)
        Exit Sub

' Resume Next sends control to the statement after the one that raised the error. The drop, the
' string building or the final create can fail without ending the method.
PROVA:
        Resume Next

    End Sub

#End Region

#End Region


End Module
