' Rebuilds the database view EstrazioneBilancioRpt for a period, a currency and optional project,
' site, state, donor and area filters. The only routine drops the view, then builds one CREATE
' VIEW text as a UNION of two grouped selects over the accounting table named by NomeContabilità.
' The first select covers mastro 1 and 4 accounts over the requested period. The second covers the
' other mastro values from a start tied to F_DataEsercizio(). Both halves repeat the same filters,
' and the module-level Escluso, StringaUtile, Id_Area and NomeContabilità are shared with the rest
' of the module.
Partial Module GestioneBilanci
    ''' <summary>
    ''' Check1 = 1 switches to administrative-site filtering plus the ESoloLocoRifatta clause.
    ''' Check2 = 1 limits the site test to the competence site. Check3 = 1 keeps only transactions
    ''' that touch the opening account. Check7 = 1 forces administrative-site filtering.
    ''' </summary>
    Public Sub StampaBilancioPdCProVal(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double,
                                ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer,
                                ByRef C_Stato As Double, ByRef C_Donor As String,
                                ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' These checks return before the drop, so a call without dates or currency leaves any
        ' existing view untouched.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub
        If IsNothing.IsNt(IsoValuta) Then Exit Sub

        ' With Resume Next at errore, a statement that raises is skipped and execution continues,
        ' so a failing drop still lets the create run.
        On Error GoTo errore
        Dim mysql As String
        'Rendiconto P e perdite 
        mysql = "drop view EstrazioneBilancioRpt "
        ' The view must be dropped first because CREATE VIEW on an existing name fails.
        EseguiSqlComm(mysql)

        ' Escluso is module-level, so it is reset on every call and cannot carry a previous call's
        ' value.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        ' The opening parenthesis wraps both UNION halves and is closed just before execution.
        mysql = "Create view EstrazioneBilancioRpt as ("
        mysql = mysql & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' The currency and period are repeated as literal columns on every row, with single quotes
        ' doubled. The dates here go through VB's default Date-to-String conversion, unlike the
        ' WHERE clause, which uses StringaData.
        mysql = mysql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        mysql = mysql & vbCrLf & "'" & DataIni & "' as Inizio , "
        mysql = mysql & vbCrLf & "'" & DataFin & "' as Fine , "

        mysql = mysql & vbCrLf & " OrdineBilancio.Ordine, "
        mysql = mysql & vbCrLf & " OrdineBilancio.IDMacro, "
        mysql = mysql & vbCrLf & " gruppicoge.IdGruppi, "
        mysql = mysql & vbCrLf & " OrdineBilancio.Natura, "
        mysql = mysql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        mysql = mysql & vbCrLf & " gruppicoge.Gruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.Sottogruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        mysql = mysql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' Saldo is debit minus credit per group. For example, rows with DareBLoco 150.00 and
        ' AvereBLoco 40.50 give 109.50, so a positive value is a debit balance.
        mysql = mysql & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        ' P.idprogettorendiconto, and idsedecompetenza when a site is given, must match the GROUP
        ' BY list, or SQL Server rejects the non-aggregated column.
        mysql = mysql & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then mysql = mysql & vbCrLf & ", P.idsedecompetenza"

        ' These filter values become constant columns, so the view's column list depends on which
        ' filters were set. Both halves test the same conditions, which keeps their column counts
        ' equal for the UNION.
        If Not IsNothing.IsNt(C_Sede) Then mysql = mysql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNothing.IsNt(C_Donor) Then mysql = mysql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNothing.IsNt(C_Stato) Then mysql = mysql & vbCrLf & ", " & C_Stato & " as IdStato"
        ' Id_Area is module-level state, not a parameter, so the caller must set it beforehand.
        If Not IsNothing.IsNt(Id_Area) Then mysql = mysql & vbCrLf & ", " & Id_Area & " as idAreaBil"

        mysql = mysql & vbCrLf & " FROM "
        ' Accounts reach their group through the nested join with OrdineBilancio. The LEFT join
        ' keeps groups with no reclassification row, leaving Conto NULL.
        mysql = mysql & vbCrLf & "        conti INNER JOIN"
        mysql = mysql & vbCrLf & "        OrdineBilancio INNER JOIN"
        mysql = mysql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        mysql = mysql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        mysql = mysql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        mysql = mysql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        mysql = mysql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"


        mysql = mysql & vbCrLf & " WHERE "
        ' The first half takes only mastro 1 and 4. The trailing "and" requires the date clause
        ' that follows.
        mysql = mysql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        mysql = mysql & vbCrLf & " P.DataTransazione Between "
        mysql = mysql & StringaData(DataIni)
        mysql = mysql & vbCrLf & " And "
        mysql = mysql & StringaData(DataFin)

        ' A state takes precedence over a single site. The helper returns a predicate on alias P
        ' covering the state's sites, or only their administrative side when Check7 = 1 or Escluso
        ' is set.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    mysql = mysql & vbCrLf & " and "
                    mysql = mysql & vbCrLf & StringaUtile
                End If

            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    mysql = mysql & vbCrLf & " and "
                    mysql = mysql & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' With no state, a site filters either the administrative site only, or the competence
            ' site. For example, C_Sede 7 with Check2 0 yields "(P.idsedecompetenza= 7 Or
            ' P.idsedeamm= 7)", and Check2 = 1 drops the Or part.
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then

                    mysql = mysql & vbCrLf & " and ("
                    mysql = mysql & vbCrLf & " P.idsedeamm= " & C_Sede
                    mysql = mysql & vbCrLf & "   )"
                Else
                    mysql = mysql & vbCrLf & " and ("
                    mysql = mysql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        mysql = mysql & vbCrLf & "  Or "
                        mysql = mysql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    mysql = mysql & vbCrLf & "   )"

                End If
            End If
        End If

        ' No " and " is added here, so the text from ESoloLocoRifatta must bring its own
        ' connector.
        If Escluso = True Then
            'leggo ID_Tipo_Cassa
            mysql = mysql & ESoloLocoRifatta(C_Sede)
        End If

        ' A transaction is matched by number and site. Check3 = 1 keeps lines whose transaction
        ' contains an opening-account posting. Otherwise it discards any transaction that contains
        ' a posting on either closing account.
        If Check3 = 1 Then
            mysql = mysql & vbCrLf & " and ( EXISTS"
            mysql = mysql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            mysql = mysql & vbCrLf & "  WHERE"
            mysql = mysql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            mysql = mysql & vbCrLf & " and B.idsede =  P.idsede"
            mysql = mysql & vbCrLf & " and ("
            mysql = mysql & vbCrLf & " b.idconto = " & Id_contoApertura()
            mysql = mysql & vbCrLf & " )))  "
        Else
            mysql = mysql & vbCrLf & " and (NOT EXISTS"
            mysql = mysql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            mysql = mysql & vbCrLf & "  WHERE"
            mysql = mysql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            mysql = mysql & vbCrLf & " and B.idsede =  P.idsede"
            mysql = mysql & vbCrLf & " and ("
            mysql = mysql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            mysql = mysql & vbCrLf & " or"
            mysql = mysql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            mysql = mysql & vbCrLf & " )))  "
        End If
        ' C_Progetto is a Double concatenated into the SQL, so its text follows VB's
        ' number-to-string conversion.
        If Not IsNothing.IsNt(C_Progetto) Then
            mysql = mysql & vbCrLf & " and ("
            mysql = mysql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            mysql = mysql & vbCrLf & "   )"

        End If

        ' Projects are limited to those linked to the area in AreaBilProgetti.
        If Not IsNothing.IsNt(Id_Area) Then
            mysql = mysql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            mysql = mysql & vbCrLf & " where IdAreaBil =" & Id_Area
            mysql = mysql & vbCrLf & " and  "
            mysql = mysql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            mysql = mysql & vbCrLf & "  ) "
        End If

        ' The donor is matched with LIKE, so % or _ in C_Donor act as wildcards. Without them the
        ' match is exact, subject to the column collation.
        If Not IsNothing.IsNt(C_Donor) Then
            mysql = mysql & vbCrLf & " and ( EXISTS"
            mysql = mysql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            mysql = mysql & vbCrLf & "    WHERE"
            mysql = mysql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            mysql = mysql & vbCrLf & "       and ("
            mysql = mysql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            mysql = mysql & vbCrLf & "   )))  "
        End If

        ' Every non-constant column of the select list appears here; the literal filter columns
        ' need no grouping.
        mysql = mysql & vbCrLf & " GROUP BY "

        mysql = mysql & vbCrLf & " OrdineBilancio.Ordine, "
        mysql = mysql & vbCrLf & " OrdineBilancio.IDMacro, "
        mysql = mysql & vbCrLf & " gruppicoge.IdGruppi, "
        mysql = mysql & vbCrLf & " OrdineBilancio.Natura, "
        mysql = mysql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        mysql = mysql & vbCrLf & " gruppicoge.Gruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.Sottogruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.BudgetItem, "
        mysql = mysql & vbCrLf & " gruppicoge.Dettagli "


        mysql = mysql & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then mysql = mysql & vbCrLf & ", P.idsedecompetenza"


        ' UNION discards rows identical across the two halves. The second half repeats the first
        ' select list column for column.
        mysql = mysql & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        mysql = mysql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        mysql = mysql & vbCrLf & "'" & DataIni & "' as Inizio , "
        mysql = mysql & vbCrLf & "'" & DataFin & "' as Fine , "

        mysql = mysql & vbCrLf & " OrdineBilancio.Ordine, "
        mysql = mysql & vbCrLf & " OrdineBilancio.IDMacro, "
        mysql = mysql & vbCrLf & " gruppicoge.IdGruppi, "
        mysql = mysql & vbCrLf & " OrdineBilancio.Natura, "
        mysql = mysql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        mysql = mysql & vbCrLf & " gruppicoge.Gruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.Sottogruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        mysql = mysql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        mysql = mysql & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "

        mysql = mysql & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then mysql = mysql & vbCrLf & ", P.idsedecompetenza"

        If Not IsNothing.IsNt(C_Sede) Then mysql = mysql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNothing.IsNt(C_Donor) Then mysql = mysql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNothing.IsNt(C_Stato) Then mysql = mysql & vbCrLf & ", " & C_Stato & " as IdStato"
        If Not IsNothing.IsNt(Id_Area) Then mysql = mysql & vbCrLf & ", " & Id_Area & " as idAreaBil"

        mysql = mysql & vbCrLf & " FROM "
        mysql = mysql & vbCrLf & "        conti INNER JOIN"
        mysql = mysql & vbCrLf & "        OrdineBilancio INNER JOIN"
        mysql = mysql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        mysql = mysql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        mysql = mysql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        mysql = mysql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        mysql = mysql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"


        mysql = mysql & vbCrLf & " WHERE "
        ' The second half takes mastro 2, 3 and anything above 4. Together with the first half,
        ' this covers every mastro value from 1 upward.
        mysql = mysql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "


        ' If DataIni falls in a year before that of F_DataEsercizio(), the range starts at
        ' DataIni. Otherwise it starts at F_DataEsercizio(), which may precede DataIni, so these
        ' balances accumulate from that point rather than from DataIni.
        mysql = mysql & vbCrLf & " ( P.DataTransazione BETWEEN "
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            mysql = mysql & StringaData(DataIni)
        Else
            mysql = mysql & StringaData(F_DataEsercizio())

        End If
        mysql = mysql & vbCrLf & " AND " & StringaData(DataFin)
        mysql = mysql & vbCrLf & " )"

        ' The site, state, exclusion, opening/closing, project, area and donor filters below
        ' mirror the first half, so any change must be made in both places.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    mysql = mysql & vbCrLf & " and "
                    mysql = mysql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    mysql = mysql & vbCrLf & " and "
                    mysql = mysql & vbCrLf & StringaUtile
                End If
            End If
        Else

            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    mysql = mysql & vbCrLf & " and ("
                    mysql = mysql & vbCrLf & " P.idsedeamm= " & C_Sede
                    mysql = mysql & vbCrLf & "   )"
                Else
                    mysql = mysql & vbCrLf & " and ("
                    mysql = mysql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        mysql = mysql & vbCrLf & "  Or "
                        mysql = mysql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    mysql = mysql & vbCrLf & "   )"
                End If
            End If
        End If
        If Escluso = True Then
            'leggo ID_Tipo_Cassa
            mysql = mysql & ESoloLocoRifatta(C_Sede)
        End If
        If Check3 = 1 Then
            mysql = mysql & vbCrLf & " and ( EXISTS"
            mysql = mysql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            mysql = mysql & vbCrLf & "  WHERE"
            mysql = mysql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            mysql = mysql & vbCrLf & " and B.idsede =  P.idsede"
            mysql = mysql & vbCrLf & " and ("
            mysql = mysql & vbCrLf & " b.idconto = " & Id_contoApertura()
            mysql = mysql & vbCrLf & " )))  "
        Else
            mysql = mysql & vbCrLf & " and (NOT EXISTS"
            mysql = mysql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            mysql = mysql & vbCrLf & "  WHERE"
            mysql = mysql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            mysql = mysql & vbCrLf & " and B.idsede =  P.idsede"
            mysql = mysql & vbCrLf & " and ("
            mysql = mysql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            mysql = mysql & vbCrLf & " or"
            mysql = mysql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            mysql = mysql & vbCrLf & " )))  "
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            mysql = mysql & vbCrLf & " and ("
            mysql = mysql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            mysql = mysql & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            mysql = mysql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            mysql = mysql & vbCrLf & " where IdAreaBil =" & Id_Area
            mysql = mysql & vbCrLf & " and  "
            mysql = mysql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            mysql = mysql & vbCrLf & "  ) "

        End If

        If Not IsNothing.IsNt(C_Donor) Then
            mysql = mysql & vbCrLf & " and ( EXISTS"
            mysql = mysql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            mysql = mysql & vbCrLf & "    WHERE"
            mysql = mysql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            mysql = mysql & vbCrLf & "       and ("
            mysql = mysql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            mysql = mysql & vbCrLf & "   )))  "
        End If

        ' This GROUP BY must stay aligned with the second select list, just as the first one is
        ' with the first.
        mysql = mysql & vbCrLf & " GROUP BY "

        mysql = mysql & vbCrLf & " OrdineBilancio.Ordine, "
        mysql = mysql & vbCrLf & " OrdineBilancio.IDMacro, "
        mysql = mysql & vbCrLf & " gruppicoge.IdGruppi, "
        mysql = mysql & vbCrLf & " OrdineBilancio.Natura, "
        mysql = mysql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        mysql = mysql & vbCrLf & " gruppicoge.Gruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.Sottogruppi, "
        mysql = mysql & vbCrLf & " gruppicoge.BudgetItem, "
        mysql = mysql & vbCrLf & " gruppicoge.Dettagli"

        mysql = mysql & vbCrLf & ", P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then mysql = mysql & vbCrLf & ", P.idsedecompetenza"


        ' This closes the parenthesis opened after "as" in the CREATE VIEW.
        mysql = mysql & vbCrLf & " ) "

        On Error GoTo errore

        ' The whole view is created in one statement. If it fails, the error is skipped, and
        ' because the drop already ran, no view remains.
        EseguiSqlComm(mysql)
        Exit Sub
errore:
        ' Resume Next continues after the failing statement, so the routine always reaches Exit
        ' Sub and the caller never sees an error.
        Resume Next
    End Sub
End Module
