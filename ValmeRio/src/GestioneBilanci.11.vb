' Rebuilds the database view EstrazioneBilancioRpt, which the balance-sheet report reads, by
' dropping it and creating it again from SQL text assembled to match the caller's filters. Both
' routines follow the same order: drop the view, build a grouped SELECT with a summed Saldo,
' append optional constant columns and WHERE clauses for state, office, project, area and donor,
' then execute the CREATE VIEW. During assembly they read module-level state: NomeContabilità,
' Id_Area and Escluso, plus the scratch string StringaUtile. Errors jump to a handler that resumes
' at the next statement, so a failed drop or create does not stop the routine.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Builds the view as a UNION of two grouped queries over the ledger named by NomeContabilità.
    ''' One covers accounts whose idmastro is 1 or 4, over exactly DataIni to DataFin. The other
    ''' covers the remaining idmastro values, over a range that may start at the fiscal-year date
    ''' instead. The parameters are ByRef, but none is assigned here. If IsNt reports either date or
    ''' the currency as missing, the routine returns early and leaves the existing view untouched.
    ''' </summary>
    Public Sub StampaBilancioPdCVerifica(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        Dim StringaSql As String

        If IsNt(DataIni) = True Then Exit Sub
        If IsNt(DataFin) = True Then Exit Sub
        If IsNt(IsoValuta) = True Then Exit Sub
        ' The handler is installed before the drop, so the error raised when the view does not
        ' exist yet is resumed past and the CREATE below still runs.
        On Error GoTo Errore

        ' The view is dropped first because CREATE VIEW fails on a name that already exists; from
        ' here until the CREATE succeeds, the report has no view.
        StringaSql = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(StringaSql)


        StringaSql = "Create view EstrazioneBilancioRpt as ("
        StringaSql = StringaSql & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Single quotes are doubled so the currency code stays a valid string literal; the value
        ' is repeated as a constant column on every row.
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine carry VB's default text form of the dates as labels, while the real date
        ' filter below uses StringaData; both columns must also appear in the second branch so the
        ' UNION columns line up.
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' Saldo sums deposits minus withdrawals per group and casts the result to two decimals;
        ' for example, rows 100.00/0 and 0/30.50 in one group give 69.50.
        StringaSql = StringaSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        ' Optional columns come in a fixed order: project, competence office, Id_Sede, Donor,
        ' IdStato, idAreaBil. The second branch repeats the same conditions in the same order,
        ' because UNION needs matching column counts and positions. Only the project and
        ' competence-office columns come from the ledger, so only they are also added to GROUP BY;
        ' the others are constants.
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If IsNt(C_Donor) = False Then
            StringaSql = StringaSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNt(C_Stato) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' Id_Area is module-level, not a parameter, so this column and the area filter below
        ' follow whatever value was last stored there.
        If IsNt(Id_Area) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        StringaSql = StringaSql & vbCrLf & " FROM "
        StringaSql = StringaSql & vbCrLf & "        conti INNER JOIN"
        StringaSql = StringaSql & vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSql = StringaSql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSql = StringaSql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name is inserted as text and joined on account id. The LEFT join to
        ' GruppiCogeRiclCee keeps groups that have no reclassification row, leaving their Conto
        ' null.
        StringaSql = StringaSql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        StringaSql = StringaSql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " WHERE "
        ' This branch takes idmastro 1 and 4, and the second branch takes 2, 3 and anything above
        ' 4, so the two branches never share an account.
        StringaSql = StringaSql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        StringaSql = StringaSql & vbCrLf & " P.DataTransazione Between "


        ' StringaData supplies the SQL date literal; BETWEEN includes both ends, so postings dated
        ' on DataIni or DataFin are counted.
        StringaSql = StringaSql & StringaData(DataIni)
        StringaSql = StringaSql & vbCrLf & " And " & StringaData(DataFin)

        ' A state filter overrides the office filter: when C_Stato is present, the office clauses
        ' below are skipped. The office set then comes from SediBilAmm, or from SediBilSoloAmm
        ' when Check7 is not 0 or Escluso is set. Both helpers receive the alias "P", and their
        ' text is appended after " and ".
        If IsNt(C_Stato) = False Then

            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSql = StringaSql & vbCrLf & " and "
                    StringaSql = StringaSql & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSql = StringaSql & vbCrLf & " and "
                    StringaSql = StringaSql & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' When there is neither a state nor an office, no office condition is added and
            ' postings from every office are kept.
            If IsNt(C_Sede) = True Then
            Else
                ' With Escluso or Check7 = 1, only the administrative office must match. Otherwise
                ' a row matches on its competence office, or also on its administrative office
                ' unless Check2 = 1. Example: C_Sede 7 with Check2 0 gives "P.idsedecompetenza= 7
                ' Or P.idsedeamm= 7" inside parentheses.
                If Escluso = True Or Check7 = 1 Then
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                Else
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        StringaSql = StringaSql & vbCrLf & "  Or "
                        StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSql = StringaSql & vbCrLf & "   )"

                End If
            End If
        End If
        ' The text from ESoloLocoRifatta is appended directly, with no connector or line break
        ' added here. It is added whenever Escluso is set, whether or not a state or office was
        ' given.
        If Escluso = True Then
            StringaSql = StringaSql & ESoloLocoRifatta(C_Sede)
        End If


        ' With Check3 = 1, only postings are kept whose transaction also has a line on the account
        ' from Id_contoApertura. Otherwise, postings are dropped when their transaction also
        ' touches the account from Id_contoChiusuraP or the one from Id_contoChiusuraE. The match
        ' uses NumeroTransazione together with idsede, so equal numbers in different offices are
        ' not linked.
        If Check3 = 1 Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede =  P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " )))  "
        Else
            StringaSql = StringaSql & vbCrLf & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede =  P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " or"
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " )))  "
        End If

        ' The project and area filters both test idprogettorendiconto; the area filter keeps a row
        ' only if its project is listed in AreaBilProgetti under Id_Area.
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            StringaSql = StringaSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " and  "
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & "  ) "
        End If

        ' The donor text is used as a LIKE pattern after quote doubling, so any wildcard
        ' characters the caller includes act as wildcards, and without them the whole financier
        ' name must match.
        If IsNt(C_Donor) = False Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If


        ' GROUP BY must list every selected column that is not aggregated; Contoreport and
        ' NomeConto are grouped by their source columns because SQL Server does not accept select
        ' aliases here.
        StringaSql = StringaSql & vbCrLf & " GROUP BY "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli "
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idsedecompetenza"
        End If

        ' Groups whose summed balance is exactly zero are dropped. UNION, not UNION ALL, follows,
        ' so a row identical in both branches appears only once in the view.
        StringaSql = StringaSql & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "
        StringaSql = StringaSql & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "

        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        StringaSql = StringaSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idsedecompetenza"
        End If


        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If


        If IsNt(C_Donor) = False Then
            StringaSql = StringaSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNt(C_Stato) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If IsNt(Id_Area) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        StringaSql = StringaSql & vbCrLf & " FROM "
        StringaSql = StringaSql & vbCrLf & "        conti INNER JOIN"
        StringaSql = StringaSql & vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSql = StringaSql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSql = StringaSql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        StringaSql = StringaSql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        StringaSql = StringaSql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " WHERE "
        StringaSql = StringaSql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        StringaSql = StringaSql & vbCrLf & " ( P.DataTransazione BETWEEN "

        ' The second branch starts at DataIni only when DataIni's year is earlier than the year of
        ' F_DataEsercizio(); otherwise it starts at F_DataEsercizio() itself. Example: DataIni in
        ' year N with the fiscal date in year N+1 keeps DataIni. If both fall in year N, or
        ' DataIni is later, the start moves to the fiscal date, even when DataIni lies later in
        ' that year.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            StringaSql = StringaSql & StringaData(DataIni)
        Else
            StringaSql = StringaSql & StringaData(F_DataEsercizio())
        End If
        StringaSql = StringaSql & vbCrLf & " AND " & StringaData(DataFin)
        StringaSql = StringaSql & vbCrLf & " )"

        ' This is the same state and office logic as in the first branch; any change there must be
        ' mirrored here so both halves of the UNION cover the same offices.
        If IsNt(C_Stato) = False Then

            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSql = StringaSql & vbCrLf & " and "
                    StringaSql = StringaSql & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSql = StringaSql & vbCrLf & " and "
                    StringaSql = StringaSql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = True Then
            Else
                If Escluso = True Or Check7 = 1 Then
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                Else
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        StringaSql = StringaSql & vbCrLf & "  Or "
                        StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSql = StringaSql & vbCrLf & "   )"

                End If

            End If
        End If
        If Escluso = True Then
            StringaSql = StringaSql & ESoloLocoRifatta(C_Sede)
        End If

        ' The opening and closing transaction rule is repeated so both branches filter
        ' transactions the same way.
        If Check3 = 1 Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede =  P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " )))  "
        Else
            StringaSql = StringaSql & vbCrLf & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede =  P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " or"
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " )))  "
        End If

        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            StringaSql = StringaSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " and  "
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & "  ) "
        End If

        If IsNt(C_Donor) = False Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If


        StringaSql = StringaSql & vbCrLf & " GROUP BY "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli"
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idsedecompetenza"
        End If
        StringaSql = StringaSql & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "
        ' Closes the parenthesis opened after "as" in the CREATE VIEW text.
        StringaSql = StringaSql & vbCrLf & " ) "

        On Error GoTo Errore
        ' Runs the CREATE. If it fails, the handler resumes at Exit Sub, and if the earlier drop
        ' succeeded, no view remains for the report.
        EseguiSqlComm(StringaSql)

        Exit Sub

' Resume Next continues at the statement after the one that failed, so any error raised here is
' ignored rather than reported, whether it comes from string building, a helper call or either
' execute. A skipped assembly step leaves its clause out of the SQL.
Errore:
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds the same view with a single query over the partitadoppia table instead of a union,
    ''' joining on the group id and limited to gruppicoge.idmacro 1 to 4. Every account uses the
    ''' full DataIni to dataFin range. Parameters are ByVal and the flags are Int64. Commands go
    ''' through cn.Execute instead of EseguiSqlComm. The view gains the IdGruppoC and Mastro
    ''' columns.
    ''' </summary>
    Public Sub StampaBilancioPdCVerificaNew(ByVal DataIni As Date, ByVal dataFin As Date, ByVal C_Progetto As Double, ByVal IsoValuta As String, ByVal C_Sede As Double, ByVal Check3 As Int64, ByVal C_Stato As Double, ByVal C_Donor As String, ByVal Check1 As Int64, ByVal Check2 As Int64, ByVal Check7 As Int64)

        Dim StringaSql As String

        If IsNt(DataIni) = True Then Exit Sub
        If IsNt(dataFin) = True Then Exit Sub
        If IsNt(IsoValuta) = True Then Exit Sub
        On Error GoTo Errore

        StringaSql = "drop view EstrazioneBilancioRpt "
        ' As in the older routine, the error from dropping a missing view is resumed past.
        cn.Execute(StringaSql)

        StringaSql = "Create view EstrazioneBilancioRpt as ("
        StringaSql = StringaSql & vbCrLf & " SELECT  TOP (100) PERCENT "
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & dataFin & "' as Fine , "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        ' EGCR is a second copy of GruppiCogeRiclCee: the row whose IdCodice equals this row's
        ' IdGruppoC within the same IDMacroContiCoge, and its Conto is exposed as Mastro. Both
        ' joins are LEFT joins, so groups without a reclassification or parent row keep null
        ' values here.
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " EGCR.Conto As Mastro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        StringaSql = StringaSql & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo "
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNt(C_Donor) = False Then
            StringaSql = StringaSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If IsNt(Id_Area) = False Then
            StringaSql = StringaSql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        StringaSql = StringaSql & vbCrLf & "         FROM  gruppicoge INNER JOIN"
        StringaSql = StringaSql & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
        ' P is always partitadoppia here, joined through gruppicoge.IDGruppo rather than through
        ' conti; the transaction subqueries below still read the table named by NomeContabilità as
        ' B.
        StringaSql = StringaSql & vbCrLf & "         partitadoppia P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
        StringaSql = StringaSql & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        StringaSql = StringaSql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " WHERE "
        ' The idmacro range 1 to 4 is inclusive at both ends and replaces the idmastro split;
        ' there is no separate fiscal-year start in this routine.
        StringaSql = StringaSql & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
        StringaSql = StringaSql & vbCrLf & "  and  "
        StringaSql = StringaSql & vbCrLf & " P.DataTransazione Between "
        StringaSql = StringaSql & StringaData(DataIni)
        StringaSql = StringaSql & vbCrLf & " And " & StringaData(dataFin)

        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSql = StringaSql & vbCrLf & " and "
                    StringaSql = StringaSql & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSql = StringaSql & vbCrLf & " and "
                    StringaSql = StringaSql & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' When there is neither a state nor an office, Escluso adds ESoloLocoRifatta(C_Sede);
            ' every branch of the nested test appends the same text, so the result depends only on
            ' Escluso. Unlike the older routine, Escluso adds this text in this case only.
            If IsNt(C_Sede) = True Then
                If Escluso = True Then
                    If IsNt(C_Sede) = True And IsNt(C_Progetto) = True Then
                        StringaSql = StringaSql & ESoloLocoRifatta(C_Sede)
                    Else
                        If Check7 = 1 Then
                            StringaSql = StringaSql & ESoloLocoRifatta(C_Sede)
                        Else
                            StringaSql = StringaSql & ESoloLocoRifatta(C_Sede)
                        End If
                    End If
                End If
            Else
                ' The office rule is as before: administrative office only with Escluso or Check7
                ' = 1; otherwise competence office, widened to the administrative office unless
                ' Check2 = 1.
                If Escluso = True Or Check7 = 1 Then
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "   )"
                Else
                    StringaSql = StringaSql & vbCrLf & " and ("
                    StringaSql = StringaSql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        StringaSql = StringaSql & vbCrLf & "  Or "
                        StringaSql = StringaSql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSql = StringaSql & vbCrLf & "   )"
                End If
            End If
        End If

        ' Same transaction rule: with Check3 = 1, only transactions with an opening-account line
        ' are kept; otherwise transactions touching either closing account are excluded, matched
        ' on transaction number and office.
        If Check3 = 1 Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede =  P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " )))  "
        Else
            StringaSql = StringaSql & vbCrLf & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " and B.idsede =  P.idsede"
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " or"
            StringaSql = StringaSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & " and ("
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            StringaSql = StringaSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " and  "
            StringaSql = StringaSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & "  ) "
        End If
        If IsNt(C_Donor) = False Then
            StringaSql = StringaSql & vbCrLf & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSql = StringaSql & vbCrLf & "    WHERE"
            StringaSql = StringaSql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSql = StringaSql & vbCrLf & "       and ("
            StringaSql = StringaSql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & "   )))  "
        End If
        ' IdGruppoC and EGCR.Conto are grouped too, because they are selected without aggregation.
        StringaSql = StringaSql & vbCrLf & " GROUP BY "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        StringaSql = StringaSql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        StringaSql = StringaSql & vbCrLf & " EGCR.Conto, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " gruppicoge.Dettagli "
        If IsNt(C_Progetto) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If IsNt(C_Sede) = False Then
            StringaSql = StringaSql & vbCrLf & ", P.idsedecompetenza"
        End If
        ' Zero-balance groups are dropped as before.
        StringaSql = StringaSql & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "
        ' There is no UNION here: this parenthesis closes the CREATE VIEW right after the single
        ' SELECT.
        StringaSql = StringaSql & vbCrLf & " ) "

        On Error GoTo Errore
        ' If the CREATE fails, the handler resumes at Exit Sub and the report is left without the
        ' view the drop removed.
        cn.Execute(StringaSql)

        Exit Sub

Errore:
        Resume Next

    End Sub


End Module
