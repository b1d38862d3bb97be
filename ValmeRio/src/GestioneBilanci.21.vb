''' <summary>
''' Rebuilds the database view EstrazioneBilancioRpt, which feeds a balance report, from report
''' options chosen by the caller. The sub drops the view, then builds one CREATE VIEW statement as a
''' single growing string and runs it. The view is a UNION of two grouped SELECTs over the ledger
''' table named by NomeContabilità: one for mastri 1 and 4 over exactly DataIni..DataFin, and one
''' for mastri 2 and 3 whose start date may move to the exercise date. Both halves apply the same
''' optional filters by site, state, project, area, donor and opening or closing transactions, so a
''' change to one half must be copied to the other.
''' </summary>
Module GestioneBilanci

    ''' <summary>
    ''' Holds the site-filter fragment returned by SediBilAmm or SediBilSoloAmm. It is module-level
    ''' and is overwritten on every use, so it only means something right after being set.
    ''' </summary>
    Private StringaUtile As String

    ''' <summary>
    ''' Parameters are passed ByRef but none is reassigned here. Check1 sets Escluso, Check2 drops
    ''' the administrative-site alternative, Check3 switches between keeping opening transactions
    ''' and excluding closing ones, and Check7 switches to administrative-site-only filters.
    ''' </summary>
    Sub StampaBilancioBL(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' A missing start date, end date or currency ends the sub before the old view is dropped,
        ' so the previous view stays in place.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub
        ' With this handler, any runtime error jumps to errore and resumes at the following
        ' statement. If the drop fails, for example because the view does not exist yet, the
        ' rebuild still goes on.
        On Error GoTo errore
        Dim xs = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(xs)
        ' Escluso is not declared locally, so each call overwrites a value shared outside this
        ' sub. It is true only when Check1 is 1.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        xs = "Create view EstrazioneBilancioRpt as ("
        xs = xs & vbCrLf & " SELECT  TOP (100) PERCENT"
        ' Single quotes are doubled so the currency code is emitted as a literal, not as SQL.
        xs = xs & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' The dates are written as text labels using VB's default Date-to-string conversion. Only
        ' the WHERE clause formats them through StringaData.
        xs = xs & vbCrLf & "'" & DataIni & "' as Inizio , "
        xs = xs & vbCrLf & "'" & DataFin & "' as Fine , "
        xs = xs & vbCrLf & " OrdineBilancio.Ordine, "
        xs = xs & vbCrLf & " OrdineBilancio.IDMacro, "
        xs = xs & vbCrLf & " gruppicoge.IdGruppi, "
        xs = xs & vbCrLf & " OrdineBilancio.Natura, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.Conto, "
        xs = xs & vbCrLf & " EGCR.Conto As Mastro, "
        xs = xs & vbCrLf & " gruppicoge.Gruppi, "
        xs = xs & vbCrLf & " gruppicoge.Sottogruppi, "
        ' With a project, rows are per account (conti fields). Without one, rows are per group,
        ' using BudgetItem and Dettagli aliased to the same column names, so the view keeps one
        ' shape either way. The GROUP BY further down must follow the same choice.
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & " conti.Contoreport, "
            xs = xs & vbCrLf & " conti.NomeConto, "
        Else
            xs = xs & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            xs = xs & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        ' The balance is deposits minus withdrawals in euro, rounded to two decimals. For example,
        ' deposits of 150.00 and withdrawals of 40.25 give a Saldo of 109.75.
        xs = xs & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        ' These optional grouping columns must match the ones added to the GROUP BY, or the CREATE
        ' VIEW fails.
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            xs = xs & vbCrLf & ", P.idsedecompetenza"
        End If
        ' Id_Sede, Donor, IdStato and idAreaBil are constants repeated on every row, so they need
        ' no GROUP BY entry.
        If Not IsNt(C_Sede) Then
            xs = xs & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNt(C_Donor) Then
            xs = xs & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            xs = xs & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNt(Id_Area) Then
            xs = xs & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        xs = xs & vbCrLf & " FROM "
        xs = xs & vbCrLf & "        conti INNER JOIN"
        xs = xs & vbCrLf & "        OrdineBilancio INNER JOIN"
        xs = xs & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        xs = xs & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        xs = xs & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' Left joins keep groups that have no reclassification row; their IdGruppoC and Conto come
        ' out NULL.
        xs = xs & vbCrLf & "        LEFT OUTER JOIN  GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        xs = xs & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' The second lookup in GruppiCogeRiclCee finds the parent row of the reclassification
        ' (IdCodice equal to IdGruppoC within the same macro). It supplies the Mastro column.
        xs = xs & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        xs = xs & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        xs = xs & vbCrLf & " WHERE "
        ' First half: mastri 1 and 4, summed only over the requested period.
        xs = xs & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        xs = xs & vbCrLf & " P.DataTransazione Between "
        xs = xs & StringaData(DataIni)
        xs = xs & vbCrLf & " And "
        xs = xs & StringaData(DataFin)
        ' Site filtering has two cases. When a state is given, it wins over the site: SediBilAmm
        ' is used unless Check7 is 1 or Escluso is set, in which case SediBilSoloAmm is used. The
        ' inner IsNt tests repeat the outer one and are always true here.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    xs = xs & vbCrLf & " and "
                    xs = xs & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    xs = xs & vbCrLf & " and "
                    xs = xs & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' Without a state, a site matches as follows. In the administrative-only case, only
            ' idsedeamm is compared. Otherwise the site of competence matches, or also the
            ' administrative site unless Check2 is 1. For example, C_Sede 5 with Check2 0 gives
            ' idsedecompetenza=5 Or idsedeamm=5.
            If Not IsNt(C_Sede) Then
                If Escluso Or Check7 = 1 Then
                    xs = xs & vbCrLf & " and ("
                    xs = xs & vbCrLf & " P.idsedeamm= " & C_Sede
                    xs = xs & vbCrLf & "   )"
                Else
                    xs = xs & vbCrLf & " and ("
                    xs = xs & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 = 1 Then
                        ' niente
                    Else
                        xs = xs & vbCrLf & "  Or "
                        xs = xs & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    xs = xs & vbCrLf & "   )"
                End If
            End If
        End If

        ' When Escluso is set, ESoloLocoRifatta adds a further condition for the site, whatever
        ' the branch above chose.
        If Escluso Then
            xs = xs & ESoloLocoRifatta(C_Sede)
        End If


        ' Transactions are matched by number and site. With Check3 set, only ledger rows whose
        ' transaction also touches the opening account are kept.
        If Check3 = 1 Then

            xs = xs & vbCrLf & " and ( EXISTS"
            xs = xs & vbCrLf & " (SELECT  numerotransazione" & " FROM  " & NomeContabilità & " AS B "
            xs = xs & vbCrLf & "  WHERE"
            xs = xs & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            xs = xs & vbCrLf & " and B.idsede =  P.idsede"
            xs = xs & vbCrLf & " and ("
            xs = xs & vbCrLf & " b.idconto = " & Id_contoApertura()
            xs = xs & vbCrLf & " )))  "
        Else

            ' Otherwise, every transaction that touches either closing account is left out, so
            ' closing entries do not zero the balances.
            xs = xs & vbCrLf & " and (NOT EXISTS"
            xs = xs & vbCrLf & " (SELECT  numerotransazione" & " FROM  " & NomeContabilità & " AS B "
            xs = xs & vbCrLf & "  WHERE"
            xs = xs & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            xs = xs & vbCrLf & " and B.idsede =  P.idsede"
            xs = xs & vbCrLf & " and ("
            xs = xs & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            xs = xs & vbCrLf & " or"
            xs = xs & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            xs = xs & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & " and ("
            xs = xs & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            xs = xs & vbCrLf & "   )"
        End If
        ' The area filter keeps only rows whose reporting project is listed in AreaBilProgetti for
        ' Id_Area.
        If Not IsNt(Id_Area) Then
            xs = xs & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            xs = xs & vbCrLf & " where IdAreaBil =" & Id_Area
            xs = xs & vbCrLf & " and  "
            xs = xs & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            xs = xs & vbCrLf & "  ) "
        End If

        ' The donor is matched with LIKE, so any % or _ in C_Donor acts as a wildcard. Rows whose
        ' project has no matching financier are dropped.
        If Not IsNt(C_Donor) Then

            xs = xs & vbCrLf & " and ( EXISTS"
            xs = xs & vbCrLf & "   (SELECT  id" & " FROM  " & " progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            xs = xs & vbCrLf & "    WHERE"
            xs = xs & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            xs = xs & vbCrLf & "       and ("
            xs = xs & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            xs = xs & vbCrLf & "   )))  "
        End If

        ' Every non-aggregated, non-constant column of the SELECT must appear here, in the same
        ' account-versus-group form chosen above.
        xs = xs & vbCrLf & " GROUP BY "
        xs = xs & vbCrLf & " OrdineBilancio.Ordine, "
        xs = xs & vbCrLf & " OrdineBilancio.IDMacro, "
        xs = xs & vbCrLf & " gruppicoge.IdGruppi, "
        xs = xs & vbCrLf & " OrdineBilancio.Natura, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.Conto, "
        xs = xs & vbCrLf & " EGCR.Conto , "
        xs = xs & vbCrLf & " gruppicoge.Gruppi, "
        xs = xs & vbCrLf & " gruppicoge.Sottogruppi, "
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & " conti.Contoreport, "
            xs = xs & vbCrLf & " conti.NomeConto "
        Else
            xs = xs & vbCrLf & " gruppicoge.BudgetItem, "
            xs = xs & vbCrLf & " gruppicoge.Dettagli "
        End If
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            xs = xs & vbCrLf & ", P.idsedecompetenza"
        End If

        ' UNION, not UNION ALL, drops rows that are identical in every column across the whole
        ' result. Two halves giving the same group with an equal Saldo would collapse into one
        ' row.
        xs = xs & vbCrLf & " UNION " & " SELECT  TOP (100) PERCENT"
        xs = xs & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        xs = xs & vbCrLf & "'" & DataIni & "' as Inizio , "
        xs = xs & vbCrLf & "'" & DataFin & "' as Fine , "
        xs = xs & vbCrLf & " OrdineBilancio.Ordine, "
        xs = xs & vbCrLf & " OrdineBilancio.IDMacro, "
        xs = xs & vbCrLf & " gruppicoge.IdGruppi, "
        xs = xs & vbCrLf & " OrdineBilancio.Natura, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.Conto, "
        xs = xs & vbCrLf & " EGCR.Conto As Mastro, "
        xs = xs & vbCrLf & " gruppicoge.Gruppi, "
        xs = xs & vbCrLf & " gruppicoge.Sottogruppi, "
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & " conti.Contoreport, "
            xs = xs & vbCrLf & " conti.NomeConto, "
        Else
            xs = xs & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            xs = xs & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        xs = xs & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            xs = xs & vbCrLf & ", P.idsedecompetenza"
        End If
        If Not IsNt(C_Sede) Then
            xs = xs & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNt(C_Donor) Then
            xs = xs & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            xs = xs & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNt(Id_Area) Then
            xs = xs & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        xs = xs & vbCrLf & " FROM "
        xs = xs & vbCrLf & "        conti INNER JOIN"
        xs = xs & vbCrLf & "        OrdineBilancio INNER JOIN"
        xs = xs & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        xs = xs & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        xs = xs & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        xs = xs & vbCrLf & "        LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        xs = xs & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        xs = xs & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        xs = xs & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        xs = xs & vbCrLf & " WHERE "
        ' Second half: mastri 2 and 3. Its column list and joins must stay in the same order as
        ' the first half for the UNION to line up.
        xs = xs & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3) and  "
        xs = xs & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' The start is DataIni only when its year is earlier than the exercise date's year.
        ' Otherwise it is the exercise date, so these balances run from the exercise start to
        ' DataFin. For example, a DataIni in March of the exercise's year is replaced by the
        ' exercise date.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            xs = xs & StringaData(DataIni)
        Else
            xs = xs & StringaData(F_DataEsercizio())
        End If

        xs = xs & vbCrLf & " AND " & StringaData(DataFin)
        ' The closing parenthesis pairs with the one opened before BETWEEN. Unlike the first half,
        ' this date range is wrapped in parentheses.
        xs = xs & vbCrLf & " )"
        ' The filters from here down repeat the first half's exactly; the two copies must be kept
        ' in step.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    xs = xs & vbCrLf & " and "
                    xs = xs & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    xs = xs & vbCrLf & " and "
                    xs = xs & vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNt(C_Sede) Then
                If Escluso Or Check7 = 1 Then
                    xs = xs & vbCrLf & " and ("
                    xs = xs & vbCrLf & " P.idsedeamm= " & C_Sede
                    xs = xs & vbCrLf & "   )"
                Else
                    xs = xs & vbCrLf & " and ("
                    xs = xs & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 = 1 Then
                        ' niente
                    Else
                        xs = xs & vbCrLf & "  Or "
                        xs = xs & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    xs = xs & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso Then
            xs = xs & ESoloLocoRifatta(C_Sede)
        End If


        ' Same opening or closing rule as the first half, applied to these mastri.
        If Check3 = 1 Then

            xs = xs & vbCrLf & " and ( EXISTS"
            xs = xs & vbCrLf & " (SELECT  numerotransazione" & " FROM  " & NomeContabilità & " AS B "
            xs = xs & vbCrLf & "  WHERE"
            xs = xs & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            xs = xs & vbCrLf & " and B.idsede =  P.idsede"
            xs = xs & vbCrLf & " and ("
            xs = xs & vbCrLf & " b.idconto = " & Id_contoApertura()
            xs = xs & vbCrLf & " )))  "
        Else

            xs = xs & vbCrLf & " and (NOT EXISTS"
            xs = xs & vbCrLf & " (SELECT  numerotransazione" & " FROM  " & NomeContabilità & " AS B "
            xs = xs & vbCrLf & "  WHERE"
            xs = xs & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            xs = xs & vbCrLf & " and B.idsede =  P.idsede"
            xs = xs & vbCrLf & " and ("
            xs = xs & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            xs = xs & vbCrLf & " or"
            xs = xs & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            xs = xs & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & " and ("
            xs = xs & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            xs = xs & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            xs = xs & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            xs = xs & vbCrLf & " where IdAreaBil =" & Id_Area
            xs = xs & vbCrLf & " and  "
            xs = xs & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            xs = xs & vbCrLf & "  ) "
        End If

        If Not IsNt(C_Donor) Then

            xs = xs & vbCrLf & " and ( EXISTS"
            xs = xs & vbCrLf & "   (SELECT  id" & " FROM  " & " progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            xs = xs & vbCrLf & "    WHERE"
            xs = xs & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            xs = xs & vbCrLf & "       and ("
            xs = xs & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            xs = xs & vbCrLf & "   )))  "
        End If

        ' This GROUP BY mirrors the first half's grouping so both SELECTs return the same columns.
        xs = xs & vbCrLf & " GROUP BY "
        xs = xs & vbCrLf & " OrdineBilancio.Ordine, "
        xs = xs & vbCrLf & " OrdineBilancio.IDMacro, "
        xs = xs & vbCrLf & " gruppicoge.IdGruppi, "
        xs = xs & vbCrLf & " OrdineBilancio.Natura, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        xs = xs & vbCrLf & " GruppiCogeRiclCee.Conto, "
        xs = xs & vbCrLf & " EGCR.Conto, "
        xs = xs & vbCrLf & " gruppicoge.Gruppi, "
        xs = xs & vbCrLf & " gruppicoge.Sottogruppi, "
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & " conti.Contoreport, "
            xs = xs & vbCrLf & " conti.NomeConto "
        Else
            xs = xs & vbCrLf & " gruppicoge.BudgetItem, "
            xs = xs & vbCrLf & " gruppicoge.Dettagli "
        End If
        If Not IsNt(C_Progetto) Then
            xs = xs & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            xs = xs & vbCrLf & ", P.idsedecompetenza"
        End If
        ' Closes the parenthesis opened after "Create view EstrazioneBilancioRpt as".
        xs = xs & vbCrLf & " ) "

        On Error GoTo errore
        ' Runs the CREATE VIEW. If it fails, the handler resumes at Exit Sub, so the caller is not
        ' told and the view may be missing after the earlier drop.
        EseguiSqlComm(xs)
        Exit Sub

errore:
        ' Resume Next continues after the failing statement for every error in the sub, so no
        ' error leaves this sub.
        Resume Next
    End Sub

End Module
