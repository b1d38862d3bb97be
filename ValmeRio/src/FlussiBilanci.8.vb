' Builds two grouped SQL SELECT statements over the ledger table named by NomeContabilità, joined
' to gruppicoge and GruppiCogeRiclCee, for the group on the current rrcd1 row and the DataInizio
' to DataFine range. StringaProventiQueryCPC keeps transactions that also post to a Conti account
' with idgruppi like 'C.IV.%' and idmastro 3, and StringaQueryCPNC keeps those that do not. Both
' then add the same optional sede, coordination, project, area and donor filters. Both reassign
' the module-level sql from StringaDare() and return it, so rrcd1 must be on a valid row before
' either call.
Imports System.Data.OleDb
Partial Module FlussiBilanci

    ''' <summary>
    ''' Returns the grouped query for ledger lines whose transaction also moves a C.IV account of
    ''' mastro 3. With Escluso set, the pattern is narrower and only P.loco = 1 rows are kept.
    ''' </summary>
    Private Function StringaProventiQueryCPC() As String
        ' Si holds True, so each "Select Case Bit… / Case Si" block runs only when that flag is
        ' True.
        Dim Si As Boolean = True
        ' StringaDare() supplies the head of the statement. Every later clause is appended after a
        ' vbCrLf, which only splits the text into lines.
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "

        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        ' The ledger table is picked at run time and aliased P. P joins gruppicoge on idgruppo, so
        ' each row carries its group's reclassification.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  AS P  ON  G.IDGruppo =  P.idgruppo"
        ' The join is added whenever C_Coord is set, even when C_sede later takes precedence. As
        ' an inner join, it still drops P rows whose IdSedeAmm has no AreeGeografiche row.
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "

        ' BETWEEN includes both ends. A transaction dated exactly DataFine is counted.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)

        sql = sql & vbCrLf & " )"

        ' Pins the query to rrcd1's sede pair. The same two columns are added to GROUP BY and
        ' ORDER BY below, so these three blocks must change together.
        Select Case BitSede
            Case Si
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeCompetenza", rrcd1.Fields("idsedecompetenza").Value)
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeAmm", rrcd1.Fields("idsedeamm").Value)
        End Select

        Select Case BitProject
            Case Si
                sql = sql & vbCrLf & CondizioneUguale("P.idprogettorendiconto", rrcd1.Fields("idprogettorendiconto").Value)
        End Select

        ' Correlated test: some line of the same transaction, matched on NumeroTransazione and
        ' idsede together, must post to an account in the C.IV pattern with idmastro 3.
        sql = sql & vbCrLf & " and (  EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        ' With Escluso, only codes ending in ".2" match. For example, 'C.IV.1.2' passes and
        ' 'C.IV.1.1' does not.
        If Escluso = True Then
            sql = sql & vbCrLf & "  and  (C.idgruppi like 'C.IV.%.2' and C.idmastro =3)"
        Else
            sql = sql & vbCrLf & "  and  (C.idgruppi like 'C.IV.%' and C.idmastro =3)"
        End If
        sql = sql & vbCrLf & "  ))  "

        ' P itself is joined to every group, so this test makes the result hold all lines of any
        ' transaction that touches rrcd1's IdGruppo, not just that group's lines.
        sql = sql & vbCrLf & " and (   EXISTS"

        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"

        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value


        sql = sql & vbCrLf & "  ))  "


        ' A sede filter takes precedence; the coordination filter below applies only when C_sede
        ' is unset.
        If IsNt(C_sede) = False Then


            ' Inside this branch, the choice turns on Escluso alone. With C_sede = 5, it emits
            ' "(P.idsedecompetenza= 5 and not p.idsedeamm = 1) Or (P.idsedeamm= 5)", so competence
            ' rows administered by sede 1 are left out.
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"

                sql = sql & vbCrLf & "   )"

            Else
                ' Without Escluso, a row qualifies if either its competence sede or its
                ' administering sede equals C_sede.
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
                End If
            End If
        Else
            ' Matches C_Coord against competence sede, administering sede, or the main sede of the
            ' administering sede's AreeGeografiche row. This is why the join above is needed.
            If IsNt(C_Coord) = False Then

                sql = sql & vbCrLf & " and ("

                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord

                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sql = sql & vbCrLf & "  Or "

                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord

                sql = sql & vbCrLf & "   )"
            End If

        End If

        ' Applied in addition to whichever sede or coordination filter was chosen above.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        If IsNt(C_Progetto) = False Then

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"

        End If


        ' Keeps only rows whose reporting project is listed under area Id_Area in AreaBilProgetti.
        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' Single quotes in C_Donor are doubled, so a name like O'Brien stays inside the literal as
        ' 'O''Brien'. Because LIKE is used, any % or _ in C_Donor acts as a wildcard.
        If IsNt(C_Donor) = False Then

            sql = sql & vbCrLf & " and ( EXISTS"

            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("

            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If


        ' Drops whole transactions that touch either closing account returned by
        ' Id_contoChiusuraP() or Id_contoChiusuraE().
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

        ' G.IDGruppo appears in GROUP BY but not in ORDER BY. Rows that share the ordering columns
        ' keep no defined relative order.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case Si
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "

                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Si
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select
        ' The optional sede and project columns repeat those of GROUP BY, in the same order.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Si
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "

                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Si
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select

        Return sql
    End Function

    ''' <summary>
    ''' Mirrors StringaProventiQueryCPC with the account test inverted. It keeps transactions with
    ''' no line on a C.IV account of mastro 3, and it also excludes the opening account. Escluso
    ''' here does not narrow the C.IV pattern; it only adds the sede-1 exclusion and the P.loco = 1
    ''' filter.
    ''' </summary>
    Private Function StringaQueryCPNC() As String
        Dim Si As Boolean = True
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "

        sql = sql & vbCrLf & " gruppicoge AS G "

        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "

        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "   AS P  ON  G.IDGruppo =  P.idgruppo"

        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        sql = sql & vbCrLf & " WHERE     "

        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)

        sql = sql & vbCrLf & " )"

        Select Case BitSede
            Case Si
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeCompetenza", rrcd1.Fields("idsedecompetenza").Value)
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeAmm", rrcd1.Fields("idsedeamm").Value)
        End Select

        Select Case BitProject
            Case Si
                sql = sql & vbCrLf & CondizioneUguale("P.idprogettorendiconto", rrcd1.Fields("idprogettorendiconto").Value)
        End Select

        ' NOT EXISTS uses the broad 'C.IV.%' pattern regardless of Escluso. A transaction with any
        ' such line is left out, including one that StringaProventiQueryCPC would keep under its
        ' narrower pattern.
        sql = sql & vbCrLf & " and (  NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and  (C.idgruppi like 'C.IV.%' and C.idmastro =3)"
        sql = sql & vbCrLf & "  ))  "

        ' Same group restriction as in StringaProventiQueryCPC: every line of a transaction
        ' touching rrcd1's IdGruppo is included.
        sql = sql & vbCrLf & " and (   EXISTS"

        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"

        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value

        sql = sql & vbCrLf & "  ))  "

        ' Same precedence as in StringaProventiQueryCPC: C_sede first, otherwise C_Coord,
        ' otherwise no sede restriction.
        If IsNt(C_sede) = False Then


            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"

                sql = sql & vbCrLf & "   )"

            Else
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then

                sql = sql & vbCrLf & " and ("

                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord

                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sql = sql & vbCrLf & "  Or "

                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord

                sql = sql & vbCrLf & "   )"
            End If

        End If

        ' Applied in addition to whichever sede or coordination filter was chosen above.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If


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

            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("

            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If


        ' Unlike StringaProventiQueryCPC, this also drops transactions that touch
        ' Id_contoApertura(). Opening entries therefore never reach this result.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "

        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        ' Grouping columns match StringaProventiQueryCPC, so the two results line up group by
        ' group.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case Si
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "

                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Si
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Si
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "

                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Si
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select

        Return sql
    End Function

End Module
