' Rebuilds the database view EstrazioneBilancioRpt, which a balance report reads, by dropping it
' and re-creating it from a SQL string assembled here. The view is the UNION of two grouped
' queries over the ledger table named by NomeContabilità, joined to the account, group and
' ordering tables. The first half sums accounts with idmastro 1 or 4 over DataIni..DataFin only.
' The second half sums the other idmastro values from a start date tied to F_DataEsercizio. Both
' halves apply the same site, state, opening/closing, project, area and donor filters, so a change
' to one filter must be repeated in both.
Imports System.IO.File
Imports System.Math
Partial Module GestioneBilanci


    ''' <summary>
    ''' Check1 sets Escluso, Check7 and Check2 choose how the site filter is written, and Check3
    ''' switches between opening-only and closing-excluded transactions. None of the ByRef
    ''' parameters is assigned here.
    ''' </summary>
    Public Sub StampaBilancioPdCPro(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' Returns before the drop, so when IsNt is true for either date or the currency, the
        ' previous view stays in place unchanged.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' Armed before the drop, so an error raised by dropping the view resumes at the next
        ' statement and the create step still runs.
        On Error GoTo ErrorHandler

        Dim Sql1 As String = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(Sql1)

        ' Escluso is module-level state, reset on every call so a previous call's value cannot
        ' carry over. It drives the site branch and the ESoloLocoRifatta clause.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        Sql1 = "Create view EstrazioneBilancioRpt as ("
        Sql1 &= vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Single quotes are doubled so a value containing a quote stays one SQL literal.
        Sql1 &= vbCrLf & "'" & Strings.Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine hold the Date's default string conversion as text columns. This differs
        ' from the StringaData form used in the WHERE clause.
        Sql1 &= vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql1 &= vbCrLf & "'" & DataFin & "' as Fine , "
        Sql1 &= vbCrLf & " OrdineBilancio.Ordine, "
        Sql1 &= vbCrLf & " OrdineBilancio.IDMacro, "
        Sql1 &= vbCrLf & " gruppicoge.IdGruppi, "
        Sql1 &= vbCrLf & " OrdineBilancio.Natura, "
        Sql1 &= vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql1 &= vbCrLf & " gruppicoge.Gruppi, "
        Sql1 &= vbCrLf & " gruppicoge.Sottogruppi, "
        Sql1 &= vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql1 &= vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' For example, two lines of 100 in / 30 out and 20 in / 0 out on the same group give Saldo
        ' 90.00.
        Sql1 &= vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        Sql1 &= vbCrLf & ", P.idprogettorendiconto"
        ' idsedecompetenza is selected only when a site is given, and the GROUP BY adds it under
        ' the same test; the two must stay in step.
        If Not IsNt(C_Sede) Then Sql1 &= vbCrLf & ", P.idsedecompetenza"
        ' These literal columns are constant per view, so they need no GROUP BY entry.
        If Not IsNt(C_Sede) Then Sql1 &= vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNt(C_Donor) Then Sql1 &= vbCrLf & ", '" & Strings.Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then Sql1 &= vbCrLf & ", " & C_Stato & " as IdStato"
        If Not IsNt(Id_Area) Then Sql1 &= vbCrLf & ", " & Id_Area & " as idAreaBil"

        Sql1 &= vbCrLf & " FROM "
        Sql1 &= vbCrLf & "        conti INNER JOIN"
        Sql1 &= vbCrLf & "        OrdineBilancio INNER JOIN"

        Sql1 &= vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql1 &= vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name is spliced in from NomeContabilità, so both halves and the
        ' subqueries read the same table.
        Sql1 &= vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' The LEFT join keeps groups that have no reclassification row, with Conto null.
        Sql1 &= vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql1 &= vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql1 &= vbCrLf & " WHERE "
        ' This half covers only movements inside the period, for idmastro 1 or 4.
        Sql1 &= vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Sql1 &= vbCrLf & " P.DataTransazione Between "
        Sql1 &= StringaData(DataIni)
        Sql1 &= vbCrLf & " And "
        Sql1 &= StringaData(DataFin)

        'aggiungo condizione sedi
        If Not IsNt(C_Stato) Then
            ' A state filter takes precedence over C_Sede. SediBilAmm is used only when Check7 is
            ' 0 and Escluso is False; otherwise SediBilSoloAmm is used. Either result is stored in
            ' module-level StringaUtile.
            If (Check7 = 0 And Escluso = False) Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql1 &= vbCrLf & " and "
                    Sql1 &= vbCrLf & StringaUtile
                End If

            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql1 &= vbCrLf & " and "
                    Sql1 &= vbCrLf & StringaUtile
                End If
            End If

        Else

            ' With C_Sede = 5: if Escluso or Check7 = 1, only P.idsedeamm = 5 is kept. Otherwise,
            ' Check2 = 1 gives P.idsedecompetenza = 5, and any other Check2 value gives
            ' (idsedecompetenza = 5 Or idsedeamm = 5).
            If Not IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Sql1 &= vbCrLf & " and ("
                    Sql1 &= vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql1 &= vbCrLf & "   " & ")"
                Else
                    Sql1 &= vbCrLf & " and ("
                    Sql1 &= vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Sql1 &= vbCrLf & " " & " Or "
                        Sql1 &= vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql1 &= vbCrLf & "   " & ")"
                End If
            End If
        End If
        ' Appended whenever Escluso is True, including when a state filter was already applied
        ' above.
        If Escluso = True Then Sql1 &= ESoloLocoRifatta(C_Sede)
        'fine sedi
        If Check3 = 1 Then
            ' Keeps only lines whose transaction, matched on NumeroTransazione and idsede, also
            ' has a line on the account from Id_contoApertura(). All lines of a transaction are
            ' therefore kept or dropped together.
            Sql1 &= vbCrLf & " and ( EXISTS"
            Sql1 &= vbCrLf & " (" & "SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql1 &= vbCrLf & " " & " WHERE"
            Sql1 &= vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql1 &= vbCrLf & " and B.idsede =  P.idsede"
            Sql1 &= vbCrLf & " and ("
            Sql1 &= vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql1 &= vbCrLf & " " & ")" & "))  "
        Else

            ' Without Check3, every line of a transaction that touches either closing account is
            ' removed from the sum.
            Sql1 &= vbCrLf & " and (NOT EXISTS"
            Sql1 &= vbCrLf & " (" & "SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql1 &= vbCrLf & " " & " WHERE"
            Sql1 &= vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql1 &= vbCrLf & " and B.idsede =  P.idsede"
            Sql1 &= vbCrLf & " and ("
            Sql1 &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql1 &= vbCrLf & " or"
            Sql1 &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql1 &= vbCrLf & " " & ")" & "))  "

        End If
        ' C_Progetto is a Double concatenated directly as a number.
        If Not IsNt(C_Progetto) Then
            Sql1 &= vbCrLf & " and ("
            Sql1 &= vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql1 &= vbCrLf & "   " & ")"
        End If

        ' Id_Area is module-level; only projects listed for that area in AreaBilProgetti are kept.
        If Not IsNt(Id_Area) Then
            Sql1 &= vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql1 &= vbCrLf & " where IdAreaBil =" & Id_Area
            Sql1 &= vbCrLf & " and  "
            Sql1 &= vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql1 &= vbCrLf & "  " & ") "
        End If

        ' The donor is matched with LIKE, so % and _ in C_Donor act as wildcards, and without them
        ' the match is exact.
        If Not IsNt(C_Donor) Then
            Sql1 &= vbCrLf & " and ( EXISTS"
            Sql1 &= vbCrLf & "   " & "(" & "SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql1 &= vbCrLf & "   " & " WHERE"
            Sql1 &= vbCrLf & "       " & "(PR.id=  P.idprogettorendiconto)"
            Sql1 &= vbCrLf & "       and ("
            Sql1 &= vbCrLf & "        FN.finanziatore like '" & Strings.Replace(C_Donor, "'", "''") & "'"
            Sql1 &= vbCrLf & "   " & ")" & "))  "
        End If
        ' Every selected column that is neither aggregated nor a literal must appear here, or the
        ' CREATE VIEW fails.
        Sql1 &= vbCrLf & " GROUP BY "
        Sql1 &= vbCrLf & " OrdineBilancio.Ordine, "
        Sql1 &= vbCrLf & " OrdineBilancio.IDMacro, "
        Sql1 &= vbCrLf & " gruppicoge.IdGruppi, "
        Sql1 &= vbCrLf & " OrdineBilancio.Natura, "
        Sql1 &= vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql1 &= vbCrLf & " gruppicoge.Gruppi, "
        Sql1 &= vbCrLf & " gruppicoge.Sottogruppi, "
        Sql1 &= vbCrLf & " gruppicoge.BudgetItem, "
        Sql1 &= vbCrLf & " gruppicoge.Dettagli "
        Sql1 &= vbCrLf & ", P.idprogettorendiconto"
        If Not IsNt(C_Sede) Then Sql1 &= vbCrLf & ", P.idsedecompetenza"
        ' UNION, not UNION ALL, so a row identical in both halves appears once in the view.
        Sql1 &= vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "

        Sql1 &= vbCrLf & "'" & Strings.Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql1 &= vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql1 &= vbCrLf & "'" & DataFin & "' as Fine , "
        Sql1 &= vbCrLf & " OrdineBilancio.Ordine, "
        Sql1 &= vbCrLf & " OrdineBilancio.IDMacro, "
        Sql1 &= vbCrLf & " gruppicoge.IdGruppi, "
        Sql1 &= vbCrLf & " OrdineBilancio.Natura, "
        Sql1 &= vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql1 &= vbCrLf & " gruppicoge.Gruppi, "
        Sql1 &= vbCrLf & " gruppicoge.Sottogruppi, "
        Sql1 &= vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql1 &= vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        Sql1 &= vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        Sql1 &= vbCrLf & ", P.idprogettorendiconto"
        If Not IsNt(C_Sede) Then Sql1 &= vbCrLf & ", P.idsedecompetenza"
        If Not IsNt(C_Sede) Then Sql1 &= vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNt(C_Donor) Then Sql1 &= vbCrLf & ", '" & Strings.Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then Sql1 &= vbCrLf & ", " & C_Stato & " as IdStato"
        If Not IsNt(Id_Area) Then Sql1 &= vbCrLf & ", " & Id_Area & " as idAreaBil"

        Sql1 &= vbCrLf & " FROM "
        Sql1 &= vbCrLf & "        conti INNER JOIN"
        Sql1 &= vbCrLf & "        OrdineBilancio INNER JOIN"

        Sql1 &= vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql1 &= vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql1 &= vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Sql1 &= vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql1 &= vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql1 &= vbCrLf & " WHERE "
        ' The second half takes idmastro 2, 3 or any value above 4.
        Sql1 &= vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Sql1 &= vbCrLf & " ( P.DataTransazione BETWEEN "
        ' Only years are compared. With F_DataEsercizio in 2024, DataIni 2023-06-01 starts the
        ' range at 2023-06-01, while DataIni 2024-06-01 starts it at F_DataEsercizio, accumulating
        ' from that date rather than from DataIni.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            Sql1 &= StringaData(DataIni)
        Else
            Sql1 &= StringaData(F_DataEsercizio)
        End If
        Sql1 &= vbCrLf & " AND " & StringaData(DataFin)
        Sql1 &= vbCrLf & " )"

        'aggiungo condizione sedi
        If Not IsNt(C_Stato) Then
            ' Same state/site logic as the first half; both copies must stay identical for the
            ' halves to cover the same sites.
            If (Check7 = 0 And Escluso = False) Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    Sql1 &= vbCrLf & " and "
                    Sql1 &= vbCrLf & StringaUtile
                End If

            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    Sql1 &= vbCrLf & " and "
                    Sql1 &= vbCrLf & StringaUtile
                End If
            End If

        Else

            If Not IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Sql1 &= vbCrLf & " and ("
                    Sql1 &= vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql1 &= vbCrLf & "   " & ")"
                Else
                    Sql1 &= vbCrLf & " and ("
                    Sql1 &= vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Sql1 &= vbCrLf & " " & " Or "
                        Sql1 &= vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql1 &= vbCrLf & "   " & ")"
                End If
            End If
        End If
        ' As in the first half, appended whenever Escluso is True, even after a state filter.
        If Escluso = True Then Sql1 &= ESoloLocoRifatta(C_Sede)
        'fine sedi
        If Check3 = 1 Then

            ' Same opening/closing rule as the first half, applied to this half's accounts.
            Sql1 &= vbCrLf & " and ( EXISTS"
            Sql1 &= vbCrLf & " (" & "SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql1 &= vbCrLf & " " & " WHERE"
            Sql1 &= vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql1 &= vbCrLf & " and B.idsede =  P.idsede"
            Sql1 &= vbCrLf & " and ("
            Sql1 &= vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql1 &= vbCrLf & " " & ")" & "))  "
        Else
            Sql1 &= vbCrLf & " and (NOT EXISTS"
            Sql1 &= vbCrLf & " (" & "SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql1 &= vbCrLf & " " & " WHERE"
            Sql1 &= vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql1 &= vbCrLf & " and B.idsede =  P.idsede"
            Sql1 &= vbCrLf & " and ("
            Sql1 &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql1 &= vbCrLf & " or"
            Sql1 &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql1 &= vbCrLf & " " & ")" & "))  "

        End If
        ' The project, area and donor filters below repeat the first half's exactly.
        If Not IsNt(C_Progetto) Then
            Sql1 &= vbCrLf & " and ("
            Sql1 &= vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql1 &= vbCrLf & "   " & ")"
        End If

        If Not IsNt(Id_Area) Then
            Sql1 &= vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql1 &= vbCrLf & " where IdAreaBil =" & Id_Area
            Sql1 &= vbCrLf & " and  "
            Sql1 &= vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql1 &= vbCrLf & "  " & ") "
        End If

        If Not IsNt(C_Donor) Then
            Sql1 &= vbCrLf & " and ( EXISTS"
            Sql1 &= vbCrLf & "   " & "(" & "SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql1 &= vbCrLf & "   " & " WHERE"
            Sql1 &= vbCrLf & "       " & "(PR.id=  P.idprogettorendiconto)"
            Sql1 &= vbCrLf & "       and ("
            Sql1 &= vbCrLf & "        FN.finanziatore like '" & Strings.Replace(C_Donor, "'", "''") & "'"
            Sql1 &= vbCrLf & "   " & ")" & "))  "
        End If
        ' Mirrors the first half's GROUP BY, including the conditional idsedecompetenza, so both
        ' halves have the same columns for the UNION.
        Sql1 &= vbCrLf & " GROUP BY "
        Sql1 &= vbCrLf & " OrdineBilancio.Ordine, "
        Sql1 &= vbCrLf & " OrdineBilancio.IDMacro, "
        Sql1 &= vbCrLf & " gruppicoge.IdGruppi, "
        Sql1 &= vbCrLf & " OrdineBilancio.Natura, "
        Sql1 &= vbCrLf & "  GruppiCogeRiclCee.Conto, "
        Sql1 &= vbCrLf & " gruppicoge.Gruppi, "
        Sql1 &= vbCrLf & " gruppicoge.Sottogruppi, "
        Sql1 &= vbCrLf & " gruppicoge.BudgetItem, "
        Sql1 &= vbCrLf & " gruppicoge.Dettagli"
        Sql1 &= vbCrLf & ", P.idprogettorendiconto"
        If Not IsNt(C_Sede) Then Sql1 &= vbCrLf & ", P.idsedecompetenza"
        ' Closes the parenthesis opened after "as" in the CREATE VIEW text.
        Sql1 &= vbCrLf & " ) "

        On Error GoTo ErrorHandler
        ' If this statement raises an error, Resume Next continues at Exit Sub, so the method
        ' returns normally; by then the drop has already run.
        EseguiSqlComm(Sql1)
        Exit Sub
ErrorHandler:
        ' Resumes at the statement after whichever one failed, so no error leaves this method.
        Resume Next

    End Sub

End Module
