' Two functions build the SQL text that selects ledger rows for the group held in the current
' record of rrcd1, from the table named by NomeContabilità joined with gruppicoge and
' GruppiCogeRiclCee. Both apply the same filters: the date range from DataInizio and DataFine, an
' optional site or project breakdown driven by Check5 and Check6, one scope filter chosen from
' C_Sede, C_Coord and C_Stato, and optional project, area and donor filters. Both also drop
' transactions that touch a closing account. The two differ only in the LIKE pattern used for the
' C.IV group test. Each builds in the shared sql variable, overwriting it from scratch, so rrcd1
' must already sit on the wanted group row when either is called.
Imports System.Management
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
    '----------------------------------------------------------------------------------
    Private Function StringaProventiQueryCPCTab() As String
        ' The first assignment discards whatever an earlier call left in sql, so the result never
        ' carries clauses from a previous build.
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
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' The ledger table name is spliced in as it stands and aliased P, and every later clause,
        ' including the EXISTS subqueries, refers to that alias.
        Sql = Sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"
        ' AreeGeografiche is joined only when C_Coord is set, because only the coordination filter
        ' below reads AreeGeografiche.IdSedePrincipale; as an inner join it also drops rows whose
        ' IdSedeAmm has no area row.
        If IsNt(C_Coord) Then
        Else
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        ' CDate raises an error if the text box does not hold a date; BETWEEN includes both end
        ' dates, so a range from 1 Jan to 31 Dec keeps rows dated on either day.
        sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        Select Case Check5.CheckState
            ' With Check5 checked, rows are limited to the competence site and the administrative
            ' site of the current rrcd1 row, and the same two columns are added to the ORDER BY
            ' further down.
            Case CheckState.Checked : sql = sql & vbCrLf & " and (P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and (P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"
            Case CheckState.Unchecked
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                ' With Check6 checked, rows are limited to the rrcd1 project, matching the extra
                ' project sort key added later.
                sql = sql & vbCrLf & " and (P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
            Case CheckState.Unchecked
        End Select
        ' A row is kept only if its transaction (same number and same idsede) has at least one
        ' line on an account of mastro 3 whose group code matches the C.IV pattern; with Escluso
        ' the pattern also needs a trailing ".2". For example, 'C.IV.1.2' passes both patterns,
        ' while 'C.IV.1.1' passes only the broad one.
        sql = sql & vbCrLf & " and (  EXISTS"
        Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede = P.idsede"
        If Escluso = True Then
            sql = sql & vbCrLf & "  and  (C.idgruppi like 'C.IV.%.2' and C.idmastro =3)"
        Else
            sql = sql & vbCrLf & "  and  (C.idgruppi like 'C.IV.%' and C.idmastro =3)"
        End If
        sql = sql & vbCrLf & "  ))  "
        ' Restricts the result to the single group of the current rrcd1 row.
        sql = sql & vbCrLf & "  and  (P.idgruppo= " & rrcd1.Fields("IdGruppo").Value & ")"
        ' Only one scope filter is applied, in precedence order C_Sede, then C_Coord, then
        ' C_Stato; if both C_Sede and C_Coord are set, only P.idsedecompetenza = C_Sede is added.
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            ' Under coordination a row qualifies through its competence site, the principal site
            ' of its administrative area, or its administrative site.
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        ElseIf Not IsNt(C_Stato) Then
            ' Check7 chooses which StringheSedi builder supplies the country condition; either way
            ' the returned text is appended after "and" as a complete boolean expression on alias
            ' P.
            If Check7.CheckState = CheckState.Unchecked Then
                StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "" & StringaUtile
            Else
                StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "" & StringaUtile
            End If
        End If
        If Escluso = True Then
            ' The returned text is appended with no line break or "and", so it must carry its own
            ' leading connector to join the WHERE clause correctly.
            sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            ' The project must be listed in AreaBilProgetti for the chosen Id_Area.
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Doubling single quotes keeps a donor name such as O'Hara inside the literal as
            ' 'O''Hara'; because LIKE is used, any % or _ in C_Donor acts as a wildcard.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Excludes every line of a transaction that has any line posted to either account returned
        ' by Id_contoChiusuraP or Id_contoChiusuraE, so those transactions contribute nothing to
        ' the rows returned.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        ' The sort mirrors the grouping: group, account and contact first, then project and sites
        ' only when their checkboxes add them. Date, transaction number, site and currency come
        ' last, so the lines of one transaction stay adjacent.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & "  P.IdGruppo"
        sql = sql & vbCrLf & ", P.idconto"
        sql = sql & vbCrLf & ", P.idContatto"
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            Case CheckState.Unchecked
        End Select
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            Case CheckState.Unchecked
        End Select
        sql = sql & vbCrLf & ", P.dataTransazione"
        sql = sql & vbCrLf & ", P.numerotransazione"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.IdValuta"
        Return sql
    End Function
    '---------------------------------------------------------------
    Private Function StringaQueryDettOneriCashTab() As String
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
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        Sql = Sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"
        If IsNt(C_Coord) Then
        Else
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        ' As above, both dates go through CDate and StringaData, and the range is inclusive at
        ' both ends.
        sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        Select Case Check5.CheckState
            Case CheckState.Checked : sql = sql & vbCrLf & " and (P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and (P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"
            Case CheckState.Unchecked
        End Select
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & " and (P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
            Case CheckState.Unchecked
        End Select
        ' The transaction must contain a line on a mastro 3 account in the C.IV range. With
        ' Escluso the pattern 'C.IV%.2' matches codes ending in ".2", such as 'C.IV.3.2', and
        ' rejects 'C.IV.3.1'.
        sql = sql & vbCrLf & " and ( EXISTS"
        Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede = P.idsede"
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "
        sql = sql & vbCrLf & "  and  (P.idgruppo= " & rrcd1.Fields("IdGruppo").Value & ")"
        ' The scope precedence is the same as in the first function: C_Sede, then C_Coord, then
        ' C_Stato, and only the first one set contributes a condition.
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
                If IsNt(C_Stato) Then
                Else
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & "" & StringaUtile
                End If
            Else
                If IsNt(C_Stato) Then
                Else
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & "" & StringaUtile
                End If
            End If
        End If
        If Escluso = True Then
            ' This is appended without a separator, as in the first function.
            sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Apostrophes are doubled and the LIKE comparison lets wildcards in C_Donor match more
            ' than one donor name.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Transactions with a line on either closing account are removed whole, because the
        ' subquery matches on transaction number and site, not on the individual row.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        ' The ordering keys follow the same order as in the first function, so results from both
        ' builders line up when read group by group.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & "  P.IdGruppo"
        sql = sql & vbCrLf & ", P.idconto"
        sql = sql & vbCrLf & ", P.idContatto"
        Select Case Check6.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            Case CheckState.Unchecked
        End Select
        Select Case Check5.CheckState
            Case CheckState.Checked
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            Case CheckState.Unchecked
        End Select
        sql = sql & vbCrLf & ", P.dataTransazione"
        sql = sql & vbCrLf & ", P.numerotransazione"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.IdValuta"
        Return sql
    End Function
End Class
