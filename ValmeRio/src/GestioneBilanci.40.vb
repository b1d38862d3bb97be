' Rebuilds the SQL view EstrazioneBilancioRpt for a balance report. It drops the view, builds a
' single CREATE VIEW statement as text and runs it on the shared connection cn. The view is the
' UNION of two grouped queries over the ledger table named by NomeContabilità. One covers accounts
' in mastri 1 and 4 within DataIni..dataFin; the other covers the remaining mastri from a start
' date that may move to F_DataEsercizio(). Both halves take the same optional columns and filters
' from the parameters and from module-level state (Id_Area, Escluso), so their column lists line
' up.
Partial Module GestioneBilanci

    Public Sub StampaBilancioPdCPro(ByVal DataIni As Date, dataFin As Date, C_Progetto As Double, _
                               IsoValuta As String, C_Sede As Double, Check3 As Long, C_Stato As Double, _
                               ByVal C_Donor As String, Check1 As Long, Check2 As Long, ByVal Check7 As Long)


        ' These exits come before the drop, so a missing date or currency leaves any existing view
        ' from an earlier report unchanged.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(dataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' The handler is set before the drop, so a missing view on the first run does not stop the
        ' rebuild. Errors before the create view resume at the next statement; an error from the
        ' create view itself reaches the caller.
        On Error GoTo ERR_StampaBilanio

        Dim Sql As String

        ' The view holds this report's filters as literals, so it is dropped and recreated on
        ' every run rather than parameterised.
        Sql = "drop view EstrazioneBilancioRpt "
        cn.Execute(Sql)

        ' Escluso is module-level state and is reset here on each call that gets past the early
        ' exits, so an earlier report's setting does not carry over. It later restricts rows to
        ' Loco = 1 and switches the location filter to administrative sedi only.
        Escluso = False
        If Check1 = 1 Then Escluso = True


        Sql = "Create view EstrazioneBilancioRpt as ("
        Sql = Sql & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Doubling apostrophes keeps a quote in the currency code from ending the SQL literal
        ' early.
        Sql = Sql & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine hold the requested dates as text using VB's default Date-to-string
        ' conversion. They keep the requested range even when the second half starts earlier.
        Sql = Sql & "'" & DataIni & "' as Inizio , "
        Sql = Sql & "'" & dataFin & "' as Fine , "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' Saldo nets deposits against withdrawals per group. For example, rows of 100 in and 30
        ' out plus 0 in and 20 out give 50.00.
        Sql = Sql & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo "
        ' Every non-constant column added here must also appear in the GROUP BY at the end of this
        ' half, and in the same place in the second half, or the UNION column lists no longer
        ' match.
        Sql = Sql & vbCrLf & "," & NomeContabilità & ".idprogettorendiconto"
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "," & NomeContabilità & ".idsedecompetenza"
        End If

        If Not IsNt(C_Sede) Then
            ' Id_Sede, Donor, IdStato and idAreaBil are constant columns that echo the filters.
            ' Each one is present only when its filter is set, identically in both halves.
            Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNt(C_Stato) Then
            Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' Id_Area is module-level, not a parameter. Its value at call time both adds this column
        ' and filters projects through AreaBilProgetti.
        If Not IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " ON conti.IdConto = " & NomeContabilità & ".IDConto "
        ' A LEFT join keeps groups with no reclassification row, which then show a NULL Conto.
        Sql = Sql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & " WHERE "
        ' This half takes mastri 1 and 4 over the full requested period; BETWEEN includes both end
        ' dates.
        Sql = Sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Sql = Sql & "" & NomeContabilità & ".DataTransazione Between " & StringaData(DataIni)
        Sql = Sql & vbCrLf & " And " & StringaData(dataFin)

        ' C_Stato takes precedence over C_Sede. When both are set, only the SediBil clause filters
        ' by location, yet C_Sede still adds idsedecompetenza and Id_Sede to the columns and the
        ' grouping.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm(NomeContabilità, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            Else
                'trova solo le sedi amministrative
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm(NomeContabilità, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNt(C_Sede) Then
                ' With Escluso or Check7 = 1, only the administrative sede is matched. Otherwise
                ' both the competence sede and, unless Check2 = 1, the administrative sede are
                ' matched. For example, with C_Sede = 7 and Check2 = 0 the clause reads
                ' idsedecompetenza= 7 Or idsedeamm= 7.
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & "" & NomeContabilità & ".idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & "" & NomeContabilità & ".idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & "" & NomeContabilità & ".idsedeamm= " & C_Sede
                    End If

                    Sql = Sql & vbCrLf & "   )"

                End If


            Else

            End If
        End If

        If Escluso = True Then
            Sql = Sql & vbCrLf & " AND (" & NomeContabilità & ".Loco = 1)"
        End If
        ' Check3 = 1 keeps only transactions that also post to the opening account. Any other
        ' value drops transactions that touch either closing account.
        If Check3 = 1 Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            ' A transaction is matched on number and sede together, so the same number at another
            ' sede does not qualify it.
            Sql = Sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & " and ("
            ' C_Progetto is a Double concatenated as text. A whole id such as 12 appears as 12.
            Sql = Sql & "" & NomeContabilità & ".idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If

        If Not IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & "" & NomeContabilità & ".idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If








        ' The donor text is used as a LIKE pattern, so any % or _ it contains acts as a wildcard.
        ' Without them, it needs an exact funder name.
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "       (PR.id= " & NomeContabilità & ".idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' The grouping lists every selected column except the constants and the Saldo aggregate.
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli "
        Sql = Sql & vbCrLf & "," & NomeContabilità & ".idprogettorendiconto"
        ' idsedecompetenza is grouped only when it is selected, matching the condition used in the
        ' column list.
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "," & NomeContabilità & ".idsedecompetenza"
        End If
        ' UNION merges rows that are equal in every column across or within the halves; this is
        ' not UNION ALL.
        Sql = Sql & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        Sql = Sql & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & "'" & DataIni & "' as Inizio , "
        Sql = Sql & "'" & dataFin & "' as Fine , "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        Sql = Sql & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo "
        ' The column list from here on must stay identical to the first half.
        Sql = Sql & vbCrLf & "," & NomeContabilità & ".idprogettorendiconto"
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "," & NomeContabilità & ".idsedecompetenza"
        End If

        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNt(C_Stato) Then
            Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " ON conti.IdConto = " & NomeContabilità & ".IDConto "
        Sql = Sql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & " WHERE "
        ' This half takes every mastro not covered by the first one: 2, 3 and anything above 4.
        Sql = Sql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Sql = Sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN "
        ' The start depends on years only. If DataIni's year is below that of F_DataEsercizio(),
        ' the range starts at DataIni. Otherwise, including when DataIni is in a later year, it
        ' starts at F_DataEsercizio(), which can be earlier or later than DataIni.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Sql = Sql & "" & StringaData(DataIni)
        Else
            Sql = Sql & "" & StringaData(F_DataEsercizio())
        End If
        Sql = Sql & vbCrLf & " AND " & StringaData(dataFin)
        Sql = Sql & vbCrLf & " )"



        ' The location, Loco, opening/closing, project, area and donor filters below repeat the
        ' first half, so a change to one half needs the same change to the other.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm(NomeContabilità, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            Else
                'trova solo le sedi amministrative
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm(NomeContabilità, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & "" & NomeContabilità & ".idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & "" & NomeContabilità & ".idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & "" & NomeContabilità & ".idsedeamm= " & C_Sede
                    End If

                    Sql = Sql & vbCrLf & "   )"

                End If


            Else

            End If
        End If

        If Escluso = True Then
            Sql = Sql & vbCrLf & " AND (" & NomeContabilità & ".Loco = 1)"
        End If
        ' Uses the same Check3 test as the first half, so both halves select the same kind of
        ' transactions.
        If Check3 = 1 Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else
            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If

        If Not IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & "" & NomeContabilità & ".idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If

        ' Uses the module-level Id_Area again; it must match the idAreaBil column added above.
        If Not IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & "" & NomeContabilità & ".idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If

        If Not IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "       (PR.id= " & NomeContabilità & ".idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' This grouping mirrors the first half's, including the conditional idsedecompetenza.
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli"
        Sql = Sql & vbCrLf & "," & NomeContabilità & ".idprogettorendiconto"
        If Not IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "," & NomeContabilità & ".idsedecompetenza"
        End If
        ' Closes the parenthesis opened after CREATE VIEW ... AS.
        Sql = Sql & vbCrLf & " ) "

        On Error GoTo 0
        ' The drop has already run by this point, so if this statement fails the report view no
        ' longer exists.
        cn.Execute(Sql)

        ' Leaving here keeps normal flow out of the handler, where a Resume with no pending error
        ' would itself raise one.
        Exit Sub
ERR_StampaBilanio:
        Resume Next

    End Sub

End Module
