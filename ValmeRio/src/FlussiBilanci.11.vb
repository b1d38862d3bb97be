' Builds SQL text for two detail queries over the ledger table named by NomeContabilità. Each
' query returns ledger rows dated between DataInizio and DataFine whose transaction also contains
' a posting to the group in the current rrcd1 row and a posting to a mastro-3 account coded under
' C.IV. The rows are then narrowed by site, coordinator, project, area and donor. Both functions
' overwrite the shared module-level sql, seeding it from StringaDare() and returning it. They read
' filter state kept in the module (BitSede, BitProject, Escluso, C_sede, C_Coord, C_Progetto,
' Id_Area, C_Donor), so rrcd1 must be positioned on a row before either is called. They differ in
' which whole transactions they then reject.
Partial Module FlussiBilanci

    ''' <summary>
    ''' Rejects every transaction that also posts to mastro 1 or 4, or to any account returned by
    ''' the F_Conto… and Id_conto… helpers listed below; its EXISTS subqueries read Partitadoppia,
    ''' while P is the NomeContabilità table.
    ''' </summary>
    Private Function StringaQueryDettVarDebitiCash() As String

        Dim somma As Boolean = True

        'Debiti verso banche

        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' P rows are not themselves limited to the rrcd1 group; the EXISTS test below only
        ' requires their transaction to contain such a posting, so a transaction's other rows are
        ' returned too.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  AS P  ON  G.IDGruppo =  P.idgruppo"
        ' Added whenever C_Coord is set, because the C_Coord filter refers to AreeGeografiche; as
        ' an inner join it also drops P rows whose IdSedeAmm has no AreeGeografiche row, even when
        ' C_sede then decides the site filter.
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' This parenthesis stays open until just after the NOT EXISTS block, so the date, rrcd1
        ' and transaction tests form one group ANDed with the later filters.
        sql = sql & vbCrLf & " ("
        ' BETWEEN keeps both end dates; StringaData supplies the text placed on each side.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' somma is True, so Case somma runs only when BitSede is True; the empty Case Else adds no
        ' site restriction here.
        Select Case BitSede
            Case somma
                ' Both site values come from the current rrcd1 row, which must carry
                ' idsedecompetenza and idsedeamm whenever BitSede is set.
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeCompetenza", rrcd1.Fields("idsedecompetenza").Value)
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeAmm", rrcd1.Fields("idsedeamm").Value)
            Case Else

        End Select

        Select Case BitProject
            Case somma
                sql = sql & vbCrLf & CondizioneUguale("P.idprogettorendiconto", rrcd1.Fields("idprogettorendiconto").Value)
            Case Else
        End Select

        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        ' IdGruppo is read from rrcd1 on every call, unlike the site and project fields, which are
        ' read only when their bit is set.
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "

        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        ' With Escluso, 'C.IV%.2' keeps only C.IV codes ending in '.2' (for example 'C.IV.1.2'
        ' matches but 'C.IV.1' does not); otherwise any code starting with 'C.IV' qualifies.
        If Escluso Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & "  ))  "

        ' A transaction is rejected as a whole: if any of its Partitadoppia rows at the same site
        ' hits one of the listed conditions, none of its P rows are returned.
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede )"
        sql = sql & vbCrLf & "           and ((C.idmastro = 1) or (C.idmastro = 4)"

        ' The transfers account is appended unconditionally; each following id becomes an extra OR
        ' only when IsNt reports it as False, so unset accounts drop out of the list.
        sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfers() & ")"
        If IsNt(F_ContoInviiTraloco()) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiTraloco() & ")"
        End If
        If IsNt(F_ContoInviiDaloco()) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInviiDaloco() & ")"
        End If
        If IsNt(F_ContoTransfersDaLoco()) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoTransfersDaLoco() & ")"
        End If
        If IsNt(F_ContoPrestitiAProgetti()) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoPrestitiAProgetti() & ")"
        End If
        If IsNt(F_ContoInvii()) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & F_ContoInvii() & ")"
        End If

        If IsNt(Id_contoDiffCambioP()) = False Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & Id_contoDiffCambioP() & ")"
        End If
        If IsNt(Id_contoDiffCambioA()) = False Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & Id_contoDiffCambioA() & ")"
        End If


        ' The income account ends the OR list, and its '))' closes the group opened with 'and
        ' ((C.idmastro', so any new account must be inserted before this line.
        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & "))"

        ' Closes the NOT EXISTS subquery; the next line closes the parenthesis opened after WHERE.
        sql = sql & vbCrLf & " ))  "
        sql = sql & vbCrLf & " )"

        ' se non vuoto e se l'escluso è vero aggiunge sede competenza diversa da quella di amministrazione
        If IsNt(C_sede) = False Then
            ' With Escluso and C_sede = 5 the clause becomes '(P.idsedecompetenza= 5 and not
            ' p.idsedeamm = 1) Or (P.idsedeamm= 5)': competenza 5 with amm 7 is kept, competenza 5
            ' with amm 1 is dropped, and any row with amm 5 is kept.
            If IsNt(C_sede) = False And Escluso Then
                sql = sql & vbCrLf & " and ("
                ' se competenza è quella e amministrazione non è quella prende tutto
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                ' se amministrazione era quella e competenza era di progetto prende comunque tutto
                sql = sql & vbCrLf & " " & " Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    ' Without Escluso a row is kept when either its competence site or its
                    ' administrative site equals C_sede.
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   " & ")"
                End If
            End If
        Else
            ' C_Coord is consulted only when C_sede is unset; a row passes if its competence site,
            ' its administrative site, or its AreeGeografiche IdSedePrincipale equals C_Coord.
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & " " & " Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If

        End If

        ' Escluso narrows results twice, through the '.2' pattern above and through this loco
        ' flag.
        If Escluso Then sql = sql & vbCrLf & " AND (P.loco = 1)"

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If

        ' Keeps only rows whose reporting project is linked to area Id_Area in AreaBilProgetti.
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
            ' Single quotes in C_Donor are doubled so the value stays inside the string literal;
            ' because the comparison uses LIKE, any % or _ in it acts as a wildcard.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Site and project columns join the grouping under the same BitSede and BitProject checks
        ' that filtered them to the rrcd1 values.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case somma
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case Else
        End Select
        Select Case BitProject
            Case somma
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case Else
        End Select

        ' The ordering repeats the grouping columns, but without G.IDGruppo.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"

        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case somma
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case Else
        End Select
        Select Case BitProject
            Case somma
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case Else
        End Select

        ' sql is module-level, so it keeps this text until the next builder reassigns it.
        Return sql

    End Function
    ''' <summary>
    ''' Unlike the previous builder, its subqueries read the NomeContabilità table instead of
    ''' Partitadoppia, and it has no mastro 1/4 or special-account exclusion; it instead rejects
    ''' transactions that post to the opening or closing accounts.
    ''' </summary>
    Private Function StringaQueryDettCash() As String

        Dim somma As Boolean = True

        'Cash e equivalents

        sql = StringaDare()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"

        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

        ' No parenthesis is opened after WHERE here; each later condition is simply ANDed on.
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"

        Select Case BitSede
            Case somma
                ' These conditions are written inline instead of through CondizioneUguale,
                ' concatenating the rrcd1 values directly, so the row must carry them when the
                ' bits are set.
                sql = sql & vbCrLf & " and ( P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and ( P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"
            Case Else
        End Select

        Select Case BitProject
            Case somma
                sql = sql & vbCrLf & " and ( P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
            Case Else
        End Select

        ' Both transaction tests search the same table as P, matched on NumeroTransazione and
        ' idsede, so a transaction qualifies only through its own rows at the same site.
        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value

        sql = sql & vbCrLf & "  ))  "

        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        ' Same pattern choice as the other builder: with Escluso only C.IV codes ending in '.2'
        ' count.
        If Escluso Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "

        ' Same site logic as StringaQueryDettVarDebitiCash: C_sede takes precedence over C_Coord,
        ' and Escluso switches to the competence-or-administration rule.
        If IsNt(C_sede) = False Then
            If IsNt(C_sede) = False And Escluso Then
                sql = sql & vbCrLf & " and ("
                ' se competenza è quella e amministrazione non è quella prende tutto
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                ' se amministrazione era quella e competenza era di progetto prende comunque tutto
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   " & ")"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & " " & " Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If

        ' As in the other builder, Escluso also requires the loco flag on each returned row.
        If Escluso Then sql = sql & vbCrLf & " AND (P.loco = 1)"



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


        ' A transaction with any row on the account from Id_contoChiusuraP, Id_contoApertura or
        ' Id_contoChiusuraE is excluded entirely; all three ids are appended without IsNt checks.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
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

        ' Grouping matches the other builder column for column, including the BitSede and
        ' BitProject extras.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case somma
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case Else
        End Select

        Select Case BitProject
            Case somma
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case Else
        End Select

        ' As before, the ordering leaves out G.IDGruppo but otherwise follows the grouping.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

            Select Case BitSede
                Case somma
                    sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                    sql = sql & vbCrLf & ",  P.IdSedeAmm "
                Case Else
            End Select

            Select Case BitProject
                Case somma
                    sql = sql & vbCrLf & ",  P.idprogettorendiconto"
                Case Else
            End Select


        ' Returns the shared sql text, which stays in sql until the next builder overwrites it.
        Return sql

    End Function

End Module
