' Builds two SQL queries that list the detail ledger rows of one account group. The rows come from
' the table named by NomeContabilità, joined to the group tables. Each query keeps rows dated
' between the DataInizio and DataFine boxes whose transaction also has a line on a mastro-3
' account in the C.IV groups, and drops any transaction that also touches mastro 1 or 4 or one of
' the listed transfer, send, loan or income accounts. The group, and through Check5 and Check6 the
' sede pair and project, are read from the current row of rrcd1, so that recordset must be
' positioned before either function runs. Further site, project, area and donor filters come from
' the fields C_Sede, C_Coord, C_Stato, C_Progetto, Id_Area and C_Donor, and both builders write
' into the shared sql field and return it.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the clauses in the order SQL needs: columns, joins, date range, filters from the
    ''' current rrcd1 row, the two transaction tests, the optional filters, then the sort keys.
    ''' Moving a block out of this order would produce invalid SQL.
    ''' </summary>
    Private Function StringaQueryDettVarCreditiCashTab() As String

        ' Assigning instead of appending resets the shared sql field, so text left by an earlier
        ' builder call never carries into this query.
        sql = " SELECT     "
        sql = sql & vbCrLf & " P.dataTransazione"
        sql = sql & vbCrLf & ", P.numerotransazione"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.IdGruppo"
        sql = sql & vbCrLf & ", P.idconto"
        sql = sql & vbCrLf & ", P.idContatto"
        sql = sql & vbCrLf & ", P.Description"
        sql = sql & vbCrLf & ", P.ref_nr"
        sql = sql & vbCrLf & ", P.IdValuta"
        sql = sql & vbCrLf & ", P.importodepositi"
        sql = sql & vbCrLf & ", P.importoprelievi"
        sql = sql & vbCrLf & ", P.eurodepositi"
        sql = sql & vbCrLf & ", P.europrelievi"
        sql = sql & vbCrLf & ", P.DareBLoco"
        sql = sql & vbCrLf & ", P.AvereBLoco"
        sql = sql & vbCrLf & ", P.NumerofatturaAcquisto"
        sql = sql & vbCrLf & ", P.DataFattura"
        sql = sql & vbCrLf & ", P.idsedecompetenza"
        sql = sql & vbCrLf & ", P.idsedeamm"
        sql = sql & vbCrLf & ", P.idprogettorendiconto"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        ' G must match GC on both IDMacro and IdGruppi, so a group with no reclassification row in
        ' GruppiCogeRiclCee contributes no ledger rows.
        sql = sql & vbCrLf & " INNER JOIN " & _
                " " & _
                "GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' The ledger table name is spliced in from NomeContabilità, and P is the alias that every
        ' later condition and subquery refers to.
        sql = sql & vbCrLf & " INNER JOIN " & _
                " " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"
        ' The join is added whenever C_Coord is set, even if C_Sede takes priority in the site
        ' filter below. Being an inner join, it also drops ledger rows whose IdSedeAmm has no
        ' AreeGeografiche row.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN " & _
                " AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        ' da - a
        sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"

        ' Only Checked narrows the query to the sede pair of the current rrcd1 row, and Unchecked
        ' and Indeterminate add nothing. The field values are concatenated unquoted, so they must
        ' be numeric.
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & " and (P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and (P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"

            Case CheckState.Indeterminate
        End Select
        ' Same pattern for the project: Checked restricts rows to the current row's
        ' idprogettorendiconto, and other states leave them unfiltered.
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & " and (P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"

            Case CheckState.Indeterminate
        End Select
        'TUTTI TRANNE I DERUBATI DA CASHTABELLA
        'si condizionano proprio i derubati
        sql = sql & vbCrLf & " and (   EXISTS"
        ' Correlated test: row P is kept only if some line B of the same transaction lies on a
        ' mastro-3 account. A transaction is identified by the pair NumeroTransazione and idsede,
        ' not by the number alone.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede = P.idsede"
        ' With Escluso set, the pattern 'C.IV%.2' accepts a group such as 'C.IV.2' but not
        ' 'C.IV.1'. Otherwise 'C.IV%' accepts both.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If

        sql = sql & vbCrLf & "  ))  "
        ' Second correlated test. It discards the whole transaction if any of its lines sits on
        ' mastro 1 or 4 or on one of the special accounts listed next, so only transactions
        ' touching C.IV and none of these survive.
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede = P.idsede )"
        sql = sql & vbCrLf & "           and ((C.idmastro = 1) or (C.idmastro = 4)"
        ' F_ContoTransfers and Id_ContoIntroiti are inserted without an IsNt check, so they must
        ' return an account id. The accounts in between are added only when they are set.
        sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfers() & ")"
        If Not IsNt(F_ContoInviiTraloco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiTraloco() & ")"
        End If
        If Not IsNt(F_ContoInviiDaloco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiDaloco() & ")"
        End If
        If Not IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfersDaLoco() & ")"
        End If
        If Not IsNt(F_ContoPrestitiAProgetti()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoPrestitiAProgetti() & ")"
        End If
        If Not IsNt(F_ContoInvii()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInvii() & ")"
        End If
        ' The first closing parenthesis ends the OR group opened at (C.idmastro = 1). The next
        ' line closes the subquery and the NOT.
        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & "))"
        sql = sql & vbCrLf & " ))  "

        ' Restricts the query to the account group of the current rrcd1 row, so each call serves
        ' one group.
        sql = sql & vbCrLf & "  and  (P.idgruppo= " & rrcd1.Fields("IdGruppo").Value & ")"
        ' Site filters are exclusive and checked in priority order: C_Sede, then C_Coord, then
        ' C_Stato. With none set, rows from every sede pass.
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Stato) Then
            If Check7.CheckState = CheckState.Unchecked Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        If Escluso Then
            ' The fragment is appended with no separator or ' and ', so the text it returns has to
            ' start with its own connector.
            sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        'AREE BIL
        If Not IsNt(Id_Area) Then
            ' Keeps only rows whose report project is listed in AreaBilProgetti for the chosen
            ' area. A row with a null idprogettorendiconto never matches the equality.
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        'DONOR 
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Single quotes are doubled so the name stays one literal, for example A'B becomes
            ' 'A''B'. Because it is a LIKE pattern, any % or _ in C_Donor acts as a wildcard.
            sql = sql & vbCrLf & "        FN.finanziatore like " & "'" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Rows are sorted by group, account and contact first, so rows of one account and contact
        ' come together.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & "  P.IdGruppo"
        sql = sql & vbCrLf & ", P.idconto"
        sql = sql & vbCrLf & ", P.idContatto"
        ' The project and sede keys are added only when the matching checkbox is Checked,
        ' mirroring the filters applied above.
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            Case CheckState.Indeterminate
        End Select

        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            Case CheckState.Indeterminate
        End Select


        ' Date, transaction number, sede and currency finish the order, so lines of one
        ' transaction stay together in date sequence.
        sql = sql & vbCrLf & ", P.dataTransazione"
        sql = sql & vbCrLf & ", P.numerotransazione"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.IdValuta"
        ' Returns the shared field's value. A later builder call overwrites the field, so callers
        ' should keep the returned string.
        Return sql
    End Function
    ''' <summary>
    ''' Builds the same query text as StringaQueryDettVarCreditiCashTab, except for an extra pair of
    ''' parentheses around the date, per-record and transaction conditions. Every condition inside
    ''' is joined by and, so the grouping selects the same rows.
    ''' </summary>
    Private Function StringaQueryDettVarDebitiCashTab() As String

        ' Resets the shared sql field, exactly as the credit builder does.
        sql = " SELECT     "
        sql = sql & vbCrLf & " P.dataTransazione"
        sql = sql & vbCrLf & ", P.numerotransazione"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.IdGruppo"
        sql = sql & vbCrLf & ", P.idconto"
        sql = sql & vbCrLf & ", P.idContatto"
        sql = sql & vbCrLf & ", P.Description"
        sql = sql & vbCrLf & ", P.ref_nr"
        sql = sql & vbCrLf & ", P.IdValuta"
        sql = sql & vbCrLf & ", P.importodepositi"
        sql = sql & vbCrLf & ", P.importoprelievi"
        sql = sql & vbCrLf & ", P.eurodepositi"
        sql = sql & vbCrLf & ", P.europrelievi"
        sql = sql & vbCrLf & ", P.DareBLoco"
        sql = sql & vbCrLf & ", P.AvereBLoco"
        sql = sql & vbCrLf & ", P.NumerofatturaAcquisto"
        sql = sql & vbCrLf & ", P.DataFattura"
        sql = sql & vbCrLf & ", P.idsedecompetenza"
        sql = sql & vbCrLf & ", P.idsedeamm"
        sql = sql & vbCrLf & ", P.idprogettorendiconto"


        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN " & _
                " " & _
                "GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN " & _
                " " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN " & _
                " AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' This parenthesis is closed by the lone one appended after the NOT EXISTS block.
        sql = sql & vbCrLf & " ("

        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"

        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & " and (P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and (P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"

            Case CheckState.Indeterminate
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & " and (P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"

            Case CheckState.Indeterminate
        End Select
        'TUTTI TRANNE I DERUBATI DA CASHTABELLA
        'si condizionano proprio i derubati
        sql = sql & vbCrLf & " and (   EXISTS"
        ' Same inclusion test as the credit builder: the transaction, identified by number and
        ' idsede, must have a line on a mastro-3 C.IV account.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede = P.idsede"

        ' Escluso narrows the accepted groups to those ending in .2, for example 'C.IV.2' but not
        ' 'C.IV.1'.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & "  ))  "

        ' Discards transactions that also touch mastro 1 or 4 or any listed special account. As
        ' above, the optional accounts appear only when set.
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede = P.idsede )"
        sql = sql & vbCrLf & "           and ((C.idmastro = 1) or (C.idmastro = 4)"
        sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfers() & ")"
        If Not IsNt(F_ContoInviiTraloco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiTraloco() & ")"
        End If
        If Not IsNt(F_ContoInviiDaloco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiDaloco() & ")"
        End If
        If Not IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfersDaLoco() & ")"
        End If
        If Not IsNt(F_ContoPrestitiAProgetti()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoPrestitiAProgetti() & ")"
        End If
        If Not IsNt(F_ContoInvii()) Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInvii() & ")"
        End If

        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & "))"
        sql = sql & vbCrLf & " ))  "
        ' Closes the grouping parenthesis opened right after WHERE, before the group and site
        ' filters are added.
        sql = sql & vbCrLf & " )"
        ' The group again comes from the current rrcd1 row, so the caller must position rrcd1
        ' first.
        sql = sql & vbCrLf & "  and  (P.idgruppo= " & rrcd1.Fields("IdGruppo").Value & ")"
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Stato) Then
            If Check7.CheckState = CheckState.Unchecked Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' As in the credit builder, this fragment is appended with no connector and must supply
        ' its own.
        If Escluso Then
            sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        'AREE BIL
        If Not IsNt(Id_Area) Then
            ' The area filter matches the project against AreaBilProgetti, so rows without a
            ' project are excluded.
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        'DONOR 
        If Not IsNt(C_Donor) Then
            ' The donor filter keeps a row only if its project's funder name matches the
            ' quote-escaped C_Donor pattern.
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like " & "'" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Same sort keys as the credit builder, with the project and sede keys again tied to
        ' Check6 and Check5.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & "  P.IdGruppo"
        sql = sql & vbCrLf & ", P.idconto"
        sql = sql & vbCrLf & ", P.idContatto"
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            Case CheckState.Indeterminate
        End Select
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            Case CheckState.Indeterminate
        End Select

        sql = sql & vbCrLf & ", P.dataTransazione"
        sql = sql & vbCrLf & ", P.numerotransazione"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.IdValuta"
        ' Returns the shared sql field, which the next builder call will overwrite.
        Return sql
    End Function

End Class
