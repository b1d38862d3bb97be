' Builds, as text, the SQL for two queries over the ledger table named by NomeContabilità: one
' returns grouped totals per account group and the other returns the matching individual
' transactions. Both read the same module-level settings (dates, site, coordinator, project, area,
' donor, Escluso, BitSede, BitProject) and the current row of rrcd1. Each keeps only transactions
' that also touch the rrcd1 group and an account whose idgruppi starts with 'C.IV', and drops
' transactions that hit either account returned by Id_contoChiusuraP or Id_contoChiusuraE. Both
' write the module-level sql field and return it.
Partial Module FlussiBilanci

    ''' <summary>
    ''' Returns the grouped query; the select list comes from StringaDare, and this method adds the
    ''' FROM, WHERE, GROUP BY and ORDER BY parts. rrcd1 must be on a row before the call, because
    ''' its fields are read directly.
    ''' </summary>
    Private Function StringaQueryDettOneriCash() As String
        ' Misto is always True, so each "Select Case ... Case Misto" below runs its branch only
        ' when the flag is True.
        Dim Misto As Boolean
        Misto = True
        ' sql is not a local variable, so this call and every append below overwrite the shared
        ' field, and its value stays there after the method returns.
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' The AreeGeografiche join is added only with a coordinator, because only the coordinator
        ' filter below refers to AreeGeografiche.IdSedePrincipale.
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both ends, so transactions dated exactly DataInizio or DataFine are
        ' counted.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio) & ""
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine) & ""
        sql = sql & vbCrLf & " )"
        ' With BitSede True, results are limited to the competence and administrative site of the
        ' current rrcd1 row, and those two columns are also added to GROUP BY and ORDER BY below.
        Select Case BitSede
            Case Misto
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeCompetenza", rrcd1.Fields.Item("idsedecompetenza").Value)
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeAmm", rrcd1.Fields.Item("idsedeamm").Value)
            Case Else
        End Select
        Select Case BitProject
            Case Misto
                sql = sql & vbCrLf & CondizioneUguale("P.idprogettorendiconto", rrcd1.Fields.Item("idprogettorendiconto").Value)
            Case Else
        End Select
        ' Correlated on transaction number and site: a ledger row is kept only if its transaction
        ' has some row in the rrcd1 group, so both sides of a double entry come through.
        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields.Item("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "
        ' The same transaction must also touch an account with idmastro 3 whose idgruppi starts
        ' with 'C.IV'.
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        ' With Escluso the pattern also needs a '.2' ending: for example 'C.IV.1.2' matches
        ' 'C.IV%.2', but 'C.IV.1' matches only the wider pattern.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "
        ' A site filter takes priority, and the coordinator filter applies only when no site is
        ' given. With Escluso, a competence match counts only when idsedeamm is not 1, while an
        ' administrative match always counts; without Escluso, either column equal to C_sede is
        ' enough.
        If IsNt(C_sede) = False Then
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        ' Escluso also limits rows to loco = 1, in both the site and the coordinator case.
        If Escluso = True Then sql = sql & vbCrLf & " AND (P.loco = 1)"

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If


        ' Keeps only projects listed for Id_Area in AreaBilProgetti.
        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' Single quotes are doubled, so a donor name such as O'Brien becomes 'O''Brien' and stays
        ' one literal. Because LIKE is used, % or _ in C_Donor act as wildcards.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Drops every transaction with any row on either account id returned by these two
        ' functions, even when the row being counted is on another account.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        ' The grouping keys here and the optional site and project keys below are added under the
        ' same flags as the matching filters above.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case Misto
                sql = sql & vbCrLf & ", " & " P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", " & " P.IdSedeAmm "
            Case Else
        End Select
        Select Case BitProject
            Case Misto
                sql = sql & vbCrLf & ", " & " P.idprogettorendiconto"
            Case Else
        End Select
        ' Ordering follows GC.Ordine first, so groups come out in their report order, then by
        ' conto and item, with the same optional keys as GROUP BY.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro "
        sql = sql & vbCrLf & ", G.IdGruppi "
        sql = sql & vbCrLf & ", GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Misto
                sql = sql & vbCrLf & ", " & " P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", " & " P.IdSedeAmm "
            Case Else
        End Select
        Select Case BitProject
            Case Misto
                sql = sql & vbCrLf & ", " & " P.idprogettorendiconto"
            Case Else
        End Select
        ' The returned string is also the current value of the shared sql field.
        Return sql

    End Function



    ''' <summary>
    ''' Returns the detail query with one row per distinct ledger line, using the same transaction
    ''' filters as the grouped query but its own select list.
    ''' </summary>
    Private Function StringaQueryDettOneriCashDet() As String
        Dim Misto As Boolean
        Misto = True
        sql = " SELECT     "
        sql = sql & vbCrLf & " ES.Città "
        sql = sql & vbCrLf & ", PR.TitoloBreve "
        sql = sql & vbCrLf & ", " & " P.Datatransazione "
        sql = sql & vbCrLf & ", " & " P.Datafattura "
        sql = sql & vbCrLf & ", " & " P.numerotransazione "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        sql = sql & vbCrLf & ", " & " P.Description "
        sql = sql & vbCrLf & ", V.descrizione"
        sql = sql & vbCrLf & ",  P.importodepositi  "
        sql = sql & vbCrLf & ",  P.importoprelievi  "
        sql = sql & vbCrLf & ",  P.eurodepositi  "
        sql = sql & vbCrLf & ",  P.europrelievi "
        sql = sql & vbCrLf & ",  P.DareBLoco  AS Incassi "
        sql = sql & vbCrLf & ",  P.AvereBLoco  AS Pagamenti "
        sql = sql & vbCrLf & ", C.ContoReport"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", ESC.Città "
        sql = sql & vbCrLf & ", ESF.Città "
        ' Every join is INNER, so a ledger row with no matching group, project, currency, account
        ' or any of its three sites (own, competence, administrative) is left out. ElencoSedi is
        ' joined three times under different aliases to get each site's Città.
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " AS P  "
        sql = sql & vbCrLf & " INNER JOIN  gruppicoge AS G ON G.IDGruppo =  P.idgruppo"
        sql = sql & vbCrLf & " INNER JOIN  progetti PR  ON PR.id =  P.idprogettorendiconto"
        sql = sql & vbCrLf & " INNER JOIN  Valute V  ON V.id =  P.idValuta"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ES  ON Es.idsede =  P.idSede"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ESC  ON Esc.idsede  =  P.idsedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN  ElencoSedi AS ESF  ON EsF.idSede  =  P.idsedeamm"
        sql = sql & vbCrLf & " INNER JOIN  conti AS C  ON C.idconto  =  P.idconto"
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio) & ""
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine) & ""
        sql = sql & vbCrLf & " )"
        ' Unlike the grouped query, the site value here comes from Id_sede and not from rrcd1.
        Select Case BitSede
            Case Misto
                sql = sql & vbCrLf & " and ( P.IdSedeCompetenza =" & Id_sede & ")"
            Case Else
        End Select
        ' The project value comes from C_Progetto; when that is also set, the same condition is
        ' added again below, with no change to the result.
        Select Case BitProject
            Case Misto
                sql = sql & vbCrLf & " and ( P.idprogettorendiconto =" & C_Progetto & ")"
            Case Else
        End Select
        sql = sql & vbCrLf & " and (   EXISTS"
        ' These subqueries search the ledger table itself as B, where the grouped query searches
        ' Partitadoppia.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields.Item("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "
        sql = sql & vbCrLf & " and ( EXISTS"

        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"

        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "
        ' Same site and coordinator rules as the grouped query, so both queries pick the same
        ' transactions.
        If IsNt(C_sede) = False Then
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        If Escluso = True Then sql = sql & vbCrLf & " AND (P.loco = 1)"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            ' PR1 is used because PR is already the outer project alias, so this correlation
            ' refers to the subquery's own project row.
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR1 inner join finanziatore FN on PR1.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR1.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Drops transactions that post to either account id, as in the grouped query.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        ' Every selected column is a grouping key and nothing is aggregated, so this works like
        ' DISTINCT: two ledger rows equal in all these columns come back as one.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " ES.Città "
        sql = sql & vbCrLf & ", PR.TitoloBreve "
        sql = sql & vbCrLf & ", " & " P.Datatransazione "
        sql = sql & vbCrLf & ", " & " P.Datafattura "
        sql = sql & vbCrLf & ", " & " P.numerotransazione "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        sql = sql & vbCrLf & ", " & " P.Description "
        sql = sql & vbCrLf & ", V.descrizione"
        sql = sql & vbCrLf & ",  P.importodepositi  "
        sql = sql & vbCrLf & ",  P.importoprelievi  "
        sql = sql & vbCrLf & ",  P.eurodepositi  "
        sql = sql & vbCrLf & ",  P.europrelievi "
        sql = sql & vbCrLf & ",  P.DareBLoco  "
        sql = sql & vbCrLf & ",  P.AvereBLoco  "
        sql = sql & vbCrLf & ", C.ContoReport"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", ESC.Città "
        sql = sql & vbCrLf & ", ESF.Città "
        ' No ORDER BY is added, so the order of the detail rows is left to the database.
        Return sql

    End Function


End Module
