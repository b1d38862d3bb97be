' Builds and replaces the SQL view EstrazioneBilancioRpt, which holds account-group balances for a
' period and a currency label, narrowed by optional filters. The routine drops the view, assembles
' a CREATE VIEW text from two grouped SELECTs joined by UNION, and runs it on the module
' connection cn, so its result is the database view rather than a return value. The first SELECT
' covers accounts whose idmastro is 1 or 4 over exactly DataIni to DataFin. The second covers the
' other idmastro values over a range that may start earlier. Both halves also read the
' module-level Id_Area, Escluso and NomeContabilità, and they must keep identical column lists.
Partial Module GestioneBilanci


    ''' <summary>
    ''' An optional argument counts as absent when IsNt reports it. Each absent argument removes
    ''' both its filter and any extra output column it would add. Check7, Check2 and Check3 are only
    ''' ever compared with 0 or 1.
    ''' </summary>
    Public Sub StampaBilancioValPdCVerifica(ByRef DataIni As Date, ByRef DataFin As Date, _
                                             ByRef C_Progetto As Double, ByRef IsoValuta As String, _
                                             ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' These checks run before the drop, so a missing date or currency returns silently and
        ' leaves any existing view untouched.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' From here until the handler is reset before the final Execute, any runtime error jumps
        ' to Errore, whose Resume Next continues with the following statement; this lets the drop
        ' fail quietly when the view does not exist yet.
        On Error GoTo Errore


        Dim ssql As String
        ' Dropping first lets the same view name take a different column list on each call, since
        ' the optional columns change with the filters.
        ssql = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(ssql)


        ' The SELECT list below is repeated in the second half of the UNION. UNION matches columns
        ' by position, so any column added here must be added there in the same place and under
        ' the same condition.
        ssql = "Create view EstrazioneBilancioRpt as ("
        ssql = ssql & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' The currency and both dates are written into every row as literal text columns; single
        ' quotes in IsoValuta are doubled so the literal stays closed.
        ssql = ssql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' DataIni and DataFin go in through the default Date-to-String conversion, so Inizio and
        ' Fine carry whatever format that yields, while the WHERE clause formats the same dates
        ' with StringaData.
        ssql = ssql & vbCrLf & "'" & DataIni & "' as Inizio , "
        ssql = ssql & vbCrLf & "'" & DataFin & "' as Fine , "
        ssql = ssql & vbCrLf & " OrdineBilancio.Ordine, "
        ssql = ssql & vbCrLf & " OrdineBilancio.IDMacro, "
        ssql = ssql & vbCrLf & " gruppicoge.IdGruppi, "
        ssql = ssql & vbCrLf & " OrdineBilancio.Natura, "
        ssql = ssql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        ssql = ssql & vbCrLf & " gruppicoge.Gruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.Sottogruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        ssql = ssql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' Saldo is debit minus credit summed over the group, e.g. DareBLoco 150 and AvereBLoco 40
        ' give 110.00; a group with more credit than debit comes out negative.
        ssql = ssql & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        ' P.idprogettorendiconto and P.idsedecompetenza are real columns, so each is added to the
        ' GROUP BY under the same condition further down. Grouping by idsedecompetenza can split
        ' one account into several rows when the seat filter also admits rows by idsedeamm.
        If Not IsNt(C_Progetto) Then
            ssql = ssql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            ssql = ssql & vbCrLf & ", P.idsedecompetenza"
        End If

        ' Id_Sede, Donor, IdStato and idAreaBil are constants that echo the filters, so they need
        ' no GROUP BY entry.
        If Not IsNt(C_Sede) Then
            ssql = ssql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNt(C_Donor) Then
            ssql = ssql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            ssql = ssql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' Id_Area is module-level state, not a parameter, so it must be set or cleared before the
        ' call; it adds both this column and a project filter.
        If Not IsNt(Id_Area) Then
            ssql = ssql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        ssql = ssql & vbCrLf & " FROM "
        ssql = ssql & vbCrLf & "        conti INNER JOIN"
        ssql = ssql & vbCrLf & "        OrdineBilancio INNER JOIN"
        ssql = ssql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        ssql = ssql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità supplies the table name aliased P. The LEFT JOIN keeps groups with no
        ' GruppiCogeRiclCee row and leaves their Conto null.
        ssql = ssql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ssql = ssql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        ssql = ssql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ssql = ssql & vbCrLf & " WHERE "
        ' This half takes only idmastro 1 or 4, and the second half takes 2, 3 and anything above
        ' 4, so each account falls into at most one half.
        ssql = ssql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        ' The trailing and of the previous line joins directly onto this period test, which
        ' includes both end dates.
        ssql = ssql & vbCrLf & " P.DataTransazione Between "
        ssql = ssql & StringaData(DataIni)
        ssql = ssql & vbCrLf & " And "
        ssql = ssql & StringaData(DataFin)

        ' A given state replaces the seat filter entirely, and C_Sede then appears only as a
        ' column. Check7 = 0 with Escluso off selects the SediBilAmm condition; any other
        ' combination selects SediBilSoloAmm. Both receive the alias P, and both overwrite the
        ' module-level StringaUtile.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    ssql = ssql & vbCrLf & " and "
                    ssql = ssql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    ssql = ssql & vbCrLf & " and "
                    ssql = ssql & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' With no state, the seat filter takes one of three forms. Escluso or Check7 = 1
            ' matches idsedeamm only. Otherwise idsedecompetenza matches, and idsedeamm also
            ' matches when Check2 is not 1. For C_Sede 7 and Check2 0 this gives (
            ' P.idsedecompetenza= 7 Or P.idsedeamm= 7 ).
            If Not IsNt(C_Sede) Then
                If Escluso Or Check7 = 1 Then
                    ssql = ssql & vbCrLf & " and ("
                    ssql = ssql & vbCrLf & " P.idsedeamm= " & C_Sede
                    ssql = ssql & vbCrLf & "   )"

                Else
                    ssql = ssql & vbCrLf & " and ("
                    ssql = ssql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        ssql = ssql & vbCrLf & "  Or "
                        ssql = ssql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    ssql = ssql & vbCrLf & "   )"
                End If
            End If
        End If


        ' The text from ESoloLocoRifatta is appended with no connector added here, and it receives
        ' C_Sede even when C_Sede is absent.
        If Escluso = True Then
            ssql = ssql & ESoloLocoRifatta(C_Sede)
        End If


        ' A transaction is identified by NumeroTransazione together with idsede. With Check3 = 1,
        ' only transactions that contain a row on the Id_contoApertura account are kept.
        ' Otherwise, transactions that contain a row on either closing account are removed. This
        ' drops every row of such a transaction, not just the closing row.
        If Check3 = 1 Then
            ssql = ssql & vbCrLf & " and ( EXISTS"
            ssql = ssql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            ssql = ssql & vbCrLf & "  WHERE"
            ssql = ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            ssql = ssql & vbCrLf & " and B.idsede =  P.idsede"
            ssql = ssql & vbCrLf & " and ("
            ssql = ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
            ssql = ssql & vbCrLf & " )))  "
        Else
            ssql = ssql & vbCrLf & " and (NOT EXISTS"
            ssql = ssql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            ssql = ssql & vbCrLf & "  WHERE"
            ssql = ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            ssql = ssql & vbCrLf & " and B.idsede =  P.idsede"
            ssql = ssql & vbCrLf & " and ("
            ssql = ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            ssql = ssql & vbCrLf & " or"
            ssql = ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            ssql = ssql & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            ssql = ssql & vbCrLf & " and ("
            ssql = ssql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            ssql = ssql & vbCrLf & "   )"
        End If
        ' A row is kept only if its project is listed in AreaBilProgetti under Id_Area.
        If Not IsNt(Id_Area) Then
            ssql = ssql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            ssql = ssql & vbCrLf & " where IdAreaBil =" & Id_Area
            ssql = ssql & vbCrLf & " and  "
            ssql = ssql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            ssql = ssql & vbCrLf & "  ) "
        End If

        If Not IsNt(C_Donor) Then
            ssql = ssql & vbCrLf & " and ( EXISTS"
            ssql = ssql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            ssql = ssql & vbCrLf & "    WHERE"
            ssql = ssql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            ssql = ssql & vbCrLf & "       and ("
            ' LIKE treats % and _ in C_Donor as wildcards, so Fund% matches every financier name
            ' starting with Fund; a value without wildcards acts as an equality test.
            ssql = ssql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            ssql = ssql & vbCrLf & "   )))  "
        End If
        ssql = ssql & vbCrLf & " GROUP BY "
        ssql = ssql & vbCrLf & " OrdineBilancio.Ordine, "
        ssql = ssql & vbCrLf & " OrdineBilancio.IDMacro, "
        ssql = ssql & vbCrLf & " gruppicoge.IdGruppi, "
        ssql = ssql & vbCrLf & " OrdineBilancio.Natura, "
        ssql = ssql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        ssql = ssql & vbCrLf & " gruppicoge.Gruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.Sottogruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.BudgetItem, "
        ssql = ssql & vbCrLf & " gruppicoge.Dettagli "

        ' These entries must mirror the optional project and seat columns in the SELECT; a
        ' selected column without its GROUP BY entry makes the CREATE VIEW fail.
        If Not IsNt(C_Progetto) Then
            ssql = ssql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            ssql = ssql & vbCrLf & ", P.idsedecompetenza"
        End If
        ' Groups whose debit and credit cancel out are left out, so an account that nets to zero
        ' does not appear.
        ssql = ssql & vbCrLf & " having not Sum(DareBLoco-AvereBLoco)=0 "
        ' UNION, unlike UNION ALL, also removes rows that come out identical in both halves.
        ssql = ssql & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        ssql = ssql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ssql = ssql & vbCrLf & "'" & DataIni & "' as Inizio , "
        ssql = ssql & vbCrLf & "'" & DataFin & "' as Fine , "
        ssql = ssql & vbCrLf & " OrdineBilancio.Ordine, "
        ssql = ssql & vbCrLf & " OrdineBilancio.IDMacro, "
        ssql = ssql & vbCrLf & " gruppicoge.IdGruppi, "
        ssql = ssql & vbCrLf & " OrdineBilancio.Natura, "
        ssql = ssql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        ssql = ssql & vbCrLf & " gruppicoge.Gruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.Sottogruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        ssql = ssql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ssql = ssql & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo "
        If Not IsNt(C_Progetto) Then
            ssql = ssql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            ssql = ssql & vbCrLf & ", P.idsedecompetenza"
        End If

        If Not IsNt(C_Sede) Then
            ssql = ssql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If

        If Not IsNt(C_Donor) Then
            ssql = ssql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            ssql = ssql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNt(Id_Area) Then
            ssql = ssql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        ssql = ssql & vbCrLf & " FROM "
        ssql = ssql & vbCrLf & "        conti INNER JOIN"
        ssql = ssql & vbCrLf & "        OrdineBilancio INNER JOIN"
        ssql = ssql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        ssql = ssql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ssql = ssql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ssql = ssql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        ssql = ssql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ssql = ssql & vbCrLf & " WHERE "
        ' Besides this idmastro set, only the start of the date range differs from the first half.
        ' The filters that follow are copies and must be changed together with the ones above.
        ssql = ssql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        ssql = ssql & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' The start is DataIni only when its year is earlier than the year of F_DataEsercizio;
        ' otherwise the range starts at F_DataEsercizio. If DataIni falls in the same year but
        ' some months later, rows from F_DataEsercizio up to DataIni are summed too, so these
        ' accounts show a balance built up from that date while Inizio still shows DataIni.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            ssql = ssql & StringaData(DataIni)
        Else
            ssql = ssql & StringaData(F_DataEsercizio())
        End If
        ssql = ssql & vbCrLf & " AND " & StringaData(DataFin)
        ssql = ssql & vbCrLf & " )"

        ' The same state and seat selection as in the first half, so both halves filter by the
        ' same seats.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    ssql = ssql & vbCrLf & " and "
                    ssql = ssql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    ssql = ssql & vbCrLf & " and "
                    ssql = ssql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNt(C_Sede) Then
                If Escluso Or Check7 = 1 Then
                    ssql = ssql & vbCrLf & " and ("
                    ssql = ssql & vbCrLf & " P.idsedeamm= " & C_Sede
                    ssql = ssql & vbCrLf & "   )"

                Else
                    ssql = ssql & vbCrLf & " and ("
                    ssql = ssql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        ssql = ssql & vbCrLf & "  Or "
                        ssql = ssql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    ssql = ssql & vbCrLf & "   )"
                End If
            End If
        End If
        If Escluso = True Then
            ssql = ssql & ESoloLocoRifatta(C_Sede)
        End If
        ' The same opening and closing transaction test as the first half, applied here over the
        ' possibly wider date range.
        If Check3 = 1 Then
            ssql = ssql & vbCrLf & " and ( EXISTS"
            ssql = ssql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            ssql = ssql & vbCrLf & "  WHERE"
            ssql = ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            ssql = ssql & vbCrLf & " and B.idsede =  P.idsede"
            ssql = ssql & vbCrLf & " and ("
            ssql = ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
            ssql = ssql & vbCrLf & " )))  "
        Else
            ssql = ssql & vbCrLf & " and (NOT EXISTS"
            ssql = ssql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            ssql = ssql & vbCrLf & "  WHERE"
            ssql = ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            ssql = ssql & vbCrLf & " and B.idsede =  P.idsede"
            ssql = ssql & vbCrLf & " and ("
            ssql = ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            ssql = ssql & vbCrLf & " or"
            ssql = ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            ssql = ssql & vbCrLf & " )))  "
        End If
        If Not IsNt(C_Progetto) Then
            ssql = ssql & vbCrLf & " and ("
            ssql = ssql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            ssql = ssql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            ssql = ssql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            ssql = ssql & vbCrLf & " where IdAreaBil =" & Id_Area
            ssql = ssql & vbCrLf & " and  "
            ssql = ssql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            ssql = ssql & vbCrLf & "  ) "
        End If
        If Not IsNt(C_Donor) Then
            ssql = ssql & vbCrLf & " and ( EXISTS"
            ssql = ssql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            ssql = ssql & vbCrLf & "    WHERE"
            ssql = ssql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            ssql = ssql & vbCrLf & "       and ("
            ssql = ssql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            ssql = ssql & vbCrLf & "   )))  "
        End If
        ssql = ssql & vbCrLf & " GROUP BY "
        ssql = ssql & vbCrLf & " OrdineBilancio.Ordine, "
        ssql = ssql & vbCrLf & " OrdineBilancio.IDMacro, "
        ssql = ssql & vbCrLf & " gruppicoge.IdGruppi, "
        ssql = ssql & vbCrLf & " OrdineBilancio.Natura, "
        ssql = ssql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        ssql = ssql & vbCrLf & " gruppicoge.Gruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.Sottogruppi, "
        ssql = ssql & vbCrLf & " gruppicoge.BudgetItem, "
        ssql = ssql & vbCrLf & " gruppicoge.Dettagli"

        If Not IsNt(C_Progetto) Then
            ssql = ssql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNt(C_Sede) Then
            ssql = ssql & vbCrLf & ", P.idsedecompetenza"
        End If

        ' The final parenthesis closes the CREATE VIEW ( wrapper opened at the start of the text.
        ssql = ssql & vbCrLf & " having not Sum(DareBLoco-AvereBLoco)=0 "
        ssql = ssql & vbCrLf & " ) "

        ' A failed create leaves no view, because the old one was already dropped, so its error
        ' is passed on to the caller.
        On Error GoTo 0
        cn.Execute(ssql)
        Exit Sub
' This is reached only from errors raised before the handler is reset; Resume Next returns to the
' statement after the one that failed.
Errore:
        Resume Next
    End Sub

End Module
