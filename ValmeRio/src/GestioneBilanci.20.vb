' Rebuilds the database view EstrazioneBilancioRpt so that it holds balances per reporting group
' for a date range, filtered by project, site, state, area and donor. StampaBilancioBLEasy drops
' the old view and then builds a CREATE VIEW statement as text. The statement has two aggregated
' SELECTs over the same joins, one for accounts with idmastro 1 or 4 and one for idmastro 2 or 3,
' combined by UNION. Both halves add the same optional columns in the same order, which UNION
' needs. Besides its parameters, it reads Id_Area, NomeContabilità and cn, and assigns Escluso and
' StringaUtile, none of which are declared in the procedure.
Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Module GestioneBilanci

    ''' <summary>
    ''' The Check parameters are integer flags that are only compared with 0 or 1. C_Progetto,
    ''' C_Sede, C_Stato and C_Donor each turn a filter, and sometimes a column, on or off, depending
    ''' on whether IsNt reports them as set.
    ''' </summary>
    Sub StampaBilancioBLEasy(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double _
                             , ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer _
                            , ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer _
                            , ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' Returns before the database is touched when either date or the currency code is reported
        ' empty, so an existing view stays as it was.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' Dropping first lets the CREATE below reuse the fixed view name. On a first run there is
        ' nothing to drop, and the handler passes over that failure.
        On Error GoTo Errore
        Dim Condizione As String
        Dim NomeSqlcomm As String

        Condizione = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(Condizione)
        ' From here on, errors go to the caller. If the CREATE then fails, the old view is already
        ' gone and nothing replaces it.
        On Error GoTo 0

        ' Check1 = 1 turns on Escluso. That narrows the site filter to idsedeamm, switches the
        ' state filter to SediBilSoloAmm and appends ESoloLocoRifatta. Escluso is assigned here
        ' but declared outside the procedure, so its value outlasts the call.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        NomeSqlcomm = "Create view EstrazioneBilancioRpt as ("

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " SELECT  TOP (100) PERCENT"
        ' Single quotes are doubled so the literal stays closed; for example, a'b becomes 'a''b'.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are constant text columns made by VB's default Date-to-string
        ' conversion, while the WHERE clause formats its dates through StringaData.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "'" & DataIni & "' as Inizio , "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "'" & DataFin & "' as Fine , "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Ordine, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.IDMacro, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.IdGruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Natura, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Gruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Sottogruppi, "
        ' With a project, rows group by individual account. Without one, they group by the
        ' gruppicoge budget item, aliased to the same column names so the view keeps its shape.
        If IsNt(C_Progetto) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.Contoreport, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.NomeConto, "
        Else
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        ' The two P columns are real columns and come back in GROUP BY under the same tests.
        ' Id_Sede, Donor, IdStato and idAreaBil are constants, so they need no grouping.
        If IsNt(C_Progetto) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idsedecompetenza"
        If IsNt(C_Sede) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & C_Sede & " as Id_Sede"
        'Donor
        If IsNt(C_Donor) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & "'" & Replace(C_Donor, "'", "''") & "' as Donor"

        If IsNt(C_Stato) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & C_Stato & " as IdStato"
        ' Id_Area is not a parameter; it is read from outside the procedure and drives both this
        ' column and the AreaBilProgetti filter below.
        If IsNt(Id_Area) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & Id_Area & " as idAreaBil"

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " FROM "
        ' The nested join links OrdineBilancio to gruppicoge by macro id, then conti to gruppicoge
        ' by group id. Accounts with no matching group or order row drop out.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        conti INNER JOIN"
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        OrdineBilancio INNER JOIN"
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        ' NomeContabilità is spliced in as a table name and aliased P. The EXISTS subqueries below
        ' read the same source again as B.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON  conti.IdConto =  P.IDConto "

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " WHERE "
        ' This half takes only accounts with idmastro 1 or 4, over exactly DataIni to DataFin.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.DataTransazione Between "
        ' BETWEEN includes both ends, so lines dated on DataIni or DataFin are counted.
        NomeSqlcomm = NomeSqlcomm & StringaData(DataIni)
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " And "
        NomeSqlcomm = NomeSqlcomm & StringaData(DataFin)

        ''Sede o Stato ?
        If IsNt(C_Stato) = False Then
            ' A state takes precedence over a site: when C_Stato is set, C_Sede plays no part in
            ' the filter, though it still adds columns. SediBilAmm is used only when Check7 is 0
            ' and Escluso is off; every other combination uses SediBilSoloAmm.
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    ' The fragment built for alias P follows " and ", so it has to be a complete
                    ' predicate on its own.
                    StringaUtile = SediBilAmm("P", C_Stato)
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and "
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and "
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & StringaUtile
                End If
            End If
        Else

            If IsNt(C_Sede) = False Then
                ' Escluso or Check7 = 1 matches only the administration site. Otherwise the
                ' competence site always matches, and Check2 other than 1 also accepts the
                ' administration site. For example, C_Sede 5 with Check2 0 gives (
                ' P.idsedecompetenza= 5 Or P.idsedeamm= 5 ).
                If (Escluso = True Or Check7 = 1) Then
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idsedeamm= " & C_Sede
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )"
                Else
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If (Check2 <> 1) Then
                        NomeSqlcomm = NomeSqlcomm & vbCrLf & "  Or "
                        NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )"
                End If
            End If
        End If
        If (Escluso = True) Then
            ' The fragment is appended with no connector, so it has to begin with its own operator
            ' or be empty.
            NomeSqlcomm = NomeSqlcomm & ESoloLocoRifatta(C_Sede)
        End If

        ' Check3 = 1 keeps only lines whose transaction, matched on number and site, also has a
        ' line on the opening account. Otherwise, lines of any transaction touching either closing
        ' account are left out. The opening-account case does not also exclude closing
        ' transactions.
        If Check3 = 1 Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ( EXISTS"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "  WHERE"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and B.idsede =  P.idsede"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " b.idconto = " & Id_contoApertura()
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " )))  "
        Else
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and (NOT EXISTS"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "  WHERE"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and B.idsede =  P.idsede"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " or"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
            ' C_Progetto is written with VB's numeric-to-string conversion, the same way as C_Sede
            ' and C_Stato above.
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )"
        End If


        ' Area Bilancio?
        If IsNt(Id_Area) = False Then
            ' Keeps only lines whose reporting project is linked to the chosen balance area in
            ' AreaBilProgetti.
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " where IdAreaBil =" & Id_Area
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and  "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "  ) "
        End If
        ' Donor ?
        If IsNt(C_Donor) = False Then
            ' Keeps lines whose reporting project has a funder matching C_Donor. Because the test
            ' is LIKE, % and _ in C_Donor act as wildcards; without them the whole name must
            ' match.
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ( EXISTS"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "    WHERE"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "       and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )))  "
        End If

        ' Any column added to the SELECT list above must be added here under the same condition,
        ' or the database rejects the CREATE.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " GROUP BY "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Ordine, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.IDMacro, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.IdGruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Natura, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Gruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.Contoreport, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.NomeConto "
        Else
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.BudgetItem, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Dettagli "
        End If

        If IsNt(C_Progetto) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idsedecompetenza"

        '2°parte
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " UNION  SELECT  TOP (100) PERCENT"
        ' The second SELECT repeats the first column for column. UNION pairs columns by position
        ' and drops any row of one half that equals a row of the other.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "'" & DataIni & "' as Inizio , "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "'" & DataFin & "' as Fine , "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Ordine, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.IDMacro, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.IdGruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Natura, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Gruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.Contoreport, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.NomeConto, "
        Else
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        End If
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        If IsNt(C_Progetto) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idsedecompetenza"

        If IsNt(C_Sede) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & C_Sede & " as Id_Sede"
        'Donor
        If IsNt(C_Donor) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & "'" & Replace(C_Donor, "'", "''") & "' as Donor"

        If IsNt(C_Stato) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & C_Stato & " as IdStato"
        If IsNt(Id_Area) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", " & Id_Area & " as idAreaBil"

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " FROM "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        conti INNER JOIN"
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        OrdineBilancio INNER JOIN"
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        NomeSqlcomm = NomeSqlcomm & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " & " ON  conti.IdConto =  P.IDConto "

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " WHERE "
        ' This half takes only accounts with idmastro 2 or 3, and its date range can start earlier
        ' than DataIni.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3) and  "

        NomeSqlcomm = NomeSqlcomm & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' If DataIni falls in a year before the year of F_DataEsercizio(), the range starts at
        ' DataIni. Otherwise it starts at F_DataEsercizio(). For example, with DataIni in year N-1
        ' and the exercise date in year N, DataIni is used; with both in year N, the exercise date
        ' is used even if DataIni is later.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            NomeSqlcomm = NomeSqlcomm & StringaData(DataIni)
        Else
            NomeSqlcomm = NomeSqlcomm & StringaData(F_DataEsercizio())
        End If
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " AND "
        NomeSqlcomm = NomeSqlcomm & StringaData(DataFin)
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " )"

        ''Sede o Stato ?
        If IsNt(C_Stato) = False Then
            ' This site and state filter is the same as in the first half; a change to one must be
            ' copied to the other to keep the halves consistent.
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and "
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and "
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & StringaUtile
                End If
            End If
        Else

            If IsNt(C_Sede) = False Then
                If (Escluso = True Or Check7 = 1) Then
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idsedeamm= " & C_Sede
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )"
                Else
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If (Check2 <> 1) Then
                        NomeSqlcomm = NomeSqlcomm & vbCrLf & "  Or "
                        NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )"
                End If
            End If
        End If
        If (Escluso = True) Then
            NomeSqlcomm = NomeSqlcomm & ESoloLocoRifatta(C_Sede)
        End If

        ' Same opening and closing transaction test as in the first half, evaluated against this
        ' half's lines.
        If Check3 = 1 Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ( EXISTS"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "  WHERE"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and B.idsede =  P.idsede"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " b.idconto = " & Id_contoApertura()
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " )))  "
        Else
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and (NOT EXISTS"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "  WHERE"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and B.idsede =  P.idsede"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " or"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " )))  "
        End If
        ' The project, area and donor filters repeat the first half's, so both halves cover the
        ' same projects.
        If IsNt(C_Progetto) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )"
        End If

        ' Area Bilancio?
        If IsNt(Id_Area) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " where IdAreaBil =" & Id_Area
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and  "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "  ) "
        End If
        ' Donor ?
        If IsNt(C_Donor) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " and ( EXISTS"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "    WHERE"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "       and ("
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            NomeSqlcomm = NomeSqlcomm & vbCrLf & "   )))  "
        End If

        ' The GROUP BY matches the first half's list, including its conditional columns in the
        ' same order.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " GROUP BY "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Ordine, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.IDMacro, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.IdGruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " OrdineBilancio.Natura, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Gruppi, "
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Sottogruppi, "
        If IsNt(C_Progetto) = False Then
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.Contoreport, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " conti.NomeConto "
        Else
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.BudgetItem, "
            NomeSqlcomm = NomeSqlcomm & vbCrLf & " gruppicoge.Dettagli "
        End If

        If IsNt(C_Progetto) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then NomeSqlcomm = NomeSqlcomm & vbCrLf & ", P.idsedecompetenza"
        ' Closes the parenthesis opened after "as" in the CREATE VIEW header.
        NomeSqlcomm = NomeSqlcomm & vbCrLf & " ) "

        On Error GoTo 0
        ' Runs the CREATE through cn directly rather than EseguiSqlComm. With error trapping off,
        ' a failure here reaches the caller.
        cn.Execute(NomeSqlcomm)

        ' Keeps normal flow from falling into the handler label below.
        Exit Sub
' Only an error from the drop comes here, and it resumes at the following statement. Errors
' after the drop are raised to the caller.
Errore:
        Resume Next
    End Sub

End Module
