' Builds two SQL statements over the ledger table named by NomeContabilità and returns each as
' text. Both start from StringaDare, join postings (P) to their groups (G) and reclassification
' rows (GC), and keep postings dated between DataInizio and DataFine. They then filter whole
' transactions by the other lines they contain, using the group in the current rrcd1 record and
' the special-account lookups. Both apply the same sede, coordination, project, area and donor
' filters, and group and sort the result the same way. They write into the module-level sql
' variable and read shared settings (BitSede, BitProject, Escluso, C_sede, C_Coord and others), so
' rrcd1 must be open and positioned on a row before either is called.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Module FlussiBilanci


#Region "CPC"
    ''' <summary>
    ''' Keeps postings whose transaction has a line on rrcd1's group and a line on a mastro 3
    ''' account, and has no line on mastro 1 or 4 or on any listed special account. Only groups
    ''' under macro 3 with codes starting 'C.IV' are kept.
    ''' </summary>
    Private Function StringaQueryCPC() As String
        ' Es is always True, so "Case Es" acts as "If flag = True". The empty Case False branches
        ' add nothing.
        Dim Es As Boolean = True

        ' Overwrites the shared sql variable. Whatever StringaDare selects must be aggregates or
        ' columns in the GROUP BY built below, so changing one side means changing the other.
        sql = StringaDare()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  " & "GruppiCogeRiclCee" & " AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' Inner joins drop postings whose group has no GruppiCogeRiclCee row.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' AreeGeografiche is joined only when C_Coord is set, because the coordination filter
        ' reads AreeGeografiche.IdSedePrincipale. While joined, it also drops postings whose
        ' IdSedeAmm has no AreeGeografiche row, even when C_sede takes priority below.
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  " & "AreeGeografiche" & " ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both ends. StringaData supplies the literal format.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' With BitSede on, results are limited to the sede pair of the current rrcd1 row. Its
        ' values go into the SQL text as they are.
        Select Case BitSede
            Case Es
                sql = sql & vbCrLf & " and ( P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and ( P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"
            Case False
        End Select
        Select Case BitProject
            Case Es
                sql = sql & vbCrLf & " and ( P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
            Case False
        End Select
        ' A transaction is identified by NumeroTransazione plus idsede. For example, transaction
        ' 120 at sede 5 has lines on groups 7 and 12. If rrcd1's IdGruppo is 7, both lines pass
        ' this test.
        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "

        ' The join to Conti lets the test read the mastro of each line's account.
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "           and ((C.idmastro = 3))"
        sql = sql & vbCrLf & " ))  "

        ' A transaction is dropped if any of its lines matches one of the terms below. Optional
        ' accounts are added only when their lookup is not null, which avoids a bare "idconto = ".
        ' F_ContoTransfers and Id_ContoIntroiti are added without that check.
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede )"
        sql = sql & vbCrLf & "           and ((C.idmastro = 1) or (C.idmastro = 4)"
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
        ' These two terms test P.idconto, not B.idconto. They drop only the P line on an
        ' exchange-difference account, not its sibling lines.
        If IsNt(Id_contoDiffCambioP()) = False Then
            sql = sql & vbCrLf & "  OR ( P.idconto = " & Id_contoDiffCambioP() & ")"
        End If
        If IsNt(Id_contoDiffCambioA()) = False Then
            sql = sql & vbCrLf & "  OR ( P.idconto = " & Id_contoDiffCambioA() & ")"
        End If
        ' The first ")" closes the OR group opened at "((C.idmastro = 1)". The next line closes
        ' the subquery and "not (". Keep this balance when adding terms.
        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & "))"
        sql = sql & vbCrLf & " ))  "

        ' With Escluso, 'C.IV%.2' needs the code to end in ".2". For example, 'C.IV.1.2' matches,
        ' but 'C.IV.1' matches only the plain 'C.IV%' pattern.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (G.idmacro = 3) and (G.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (G.idmacro = 3) and (G.idgruppi like 'C.IV%') "
        End If
        ' C_sede takes priority over C_Coord. The inner IsNt check always holds here, so Escluso
        ' alone picks the branch. For example, with C_sede 8, a row with competenza 8 and amm 1 is
        ' dropped under Escluso and kept otherwise.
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
        ElseIf IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        ' Escluso also keeps only rows with loco = 1.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If

        ' The posting's project must be listed in AreaBilProgetti for Id_Area.
        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' Doubling apostrophes keeps a donor name such as O'Neil from ending the literal. Because
        ' LIKE is used, any % or _ in C_Donor acts as a wildcard.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Drops any transaction with a line on the closing or opening accounts. These three
        ' lookups are added without a null check.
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

        ' The optional sede and project columns below follow the same flags as the WHERE filters.
        ' That way, each sede or project combination gets its own row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Es
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case Es
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case False
        End Select
        ' The ORDER BY columns are a subset of the GROUP BY columns, which a grouped query
        ' requires. G.IDGruppo is grouped on but not sorted on.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Es
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case Es
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case False
        End Select
        ' The text also stays in the shared sql variable until the next build.
        Return sql
    End Function
    ''' <summary>
    ''' Uses the same skeleton as StringaQueryCPC but keeps the opposite kind of transaction: one
    ''' that contains a listed transfer, remittance, loan, income or exchange account, plus a line
    ''' on rrcd1's group. It has no mastro test, no macro or 'C.IV' group filter and no opening or
    ''' closing exclusion. It also drops transactions linked through partitadoppiaCollegate to a
    ''' form whose name contains 'cambia'.
    ''' </summary>
    Private Function StringaQueryTrasfCPC() As String
        ' As above, Es is a True constant used as a Case value.
        Dim Es As Boolean = True

        ' Starts from the same StringaDare output as StringaQueryCPC, so both statements select
        ' the same columns.
        sql = StringaDare()

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  " & "GruppiCogeRiclCee" & " AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  " & "AreeGeografiche" & " ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        Select Case BitSede
            Case Es
                sql = sql & vbCrLf & " and ( P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and ( P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"
            Case False
        End Select
        Select Case BitProject
            Case Es
                sql = sql & vbCrLf & " and ( P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
            Case False
        End Select
        ' Lines whose account is missing from Conti are ignored because of the inner join. The
        ' account list mirrors the exclusion list in StringaQueryCPC, so a transaction dropped
        ' there can appear here.
        sql = sql & vbCrLf & " and (  EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        ' F_ContoTransfers leads the OR chain without a null check, so later terms can each start
        ' with OR.
        sql = sql & vbCrLf & "     ( B.idconto = " & F_ContoTransfers() & ")"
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
        ' As in StringaQueryCPC, these terms test the posting's own account. An
        ' exchange-difference line passes whenever its transaction has any line found in Conti.
        If IsNt(Id_contoDiffCambioP()) = False Then
            sql = sql & vbCrLf & "  OR ( P.idconto = " & Id_contoDiffCambioP() & ")"
        End If
        If IsNt(Id_contoDiffCambioA()) = False Then
            sql = sql & vbCrLf & "  OR ( P.idconto = " & Id_contoDiffCambioA() & ")"
        End If
        sql = sql & vbCrLf & "  OR (B.idconto = " & Id_ContoIntroiti() & ")"
        sql = sql & vbCrLf & "  )))  "

        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        ' This is the same group test as StringaQueryCPC, with extra parentheses.
        sql = sql & vbCrLf & "      (B.idgruppo= " & rrcd1.Fields("IdGruppo").Value & ")"
        sql = sql & vbCrLf & "     )"
        sql = sql & vbCrLf & "  ))  "

        ' The transaction number is checked against all four link columns at the same sede. The N
        ' prefix makes the pattern a Unicode literal.
        sql = sql & vbCrLf & " and  ( not EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppiaCollegate AS C "
        sql = sql & vbCrLf & "           WHERE ("
        sql = sql & vbCrLf & "           C.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           OR C.NumeroTransazione1 =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           OR C.NumeroTransazione2 =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           OR C.NumeroTransazione3 =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           ) and (C.idsede =  P.idsede )"
        sql = sql & vbCrLf & "          and (c.Form LIKE N'%cambia%') )) "

        ' Uses the same sede and coordination rules as StringaQueryCPC, including the Escluso
        ' split on idsedeamm = 1.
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
        ElseIf IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        ' Escluso keeps only loco = 1 rows here too. No group-code narrowing is applied in this
        ' statement.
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

        ' Donor matching works as in StringaQueryCPC, with apostrophes doubled and LIKE wildcards
        ' active.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' The grouping and ordering match StringaQueryCPC column for column, so changes should be
        ' made to both methods together.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Es
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case Es
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case False
        End Select
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Es
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
            Case False
        End Select
        Select Case BitProject
            Case Es
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"
            Case False
        End Select

        ' The shared sql variable keeps this text after return.
        Return sql
    End Function
#End Region

End Module
