' Builds the text of two SQL queries that total ledger movements per account group (G joined to
' its CEE reclassification GC) for a detail breakdown. The joined table name, the date range and
' the filters all come from module-level state. Both functions write into the shared module
' variable sql, starting from whatever StringaDare() returns, then append FROM, WHERE, GROUP BY
' and ORDER BY clauses in that order. The current row of rrcd1 supplies the group being detailed
' and, when BitSede or BitProject is set, the site and project values, so rrcd1 must be positioned
' on a row before either function is called. StringaQueryDettBuste keeps transactions tied to
' envelope or purchase records; StringaQueryDettVarCreditiCash keeps transactions that move a
' mastro 3 account of the C.IV groups.
Imports System.Data.SqlClient
Partial Module FlussiBilanci

    ''' <summary>
    ''' Returns the query for transactions that touch the group of the current rrcd1 row and are
    ''' linked to an envelope header, envelope payment, purchase or purchase payment record; because
    ''' it overwrites the module-level sql, any text already there is lost.
    ''' </summary>
    Private Function StringaQueryDettBuste() As String

        ' Every clause below is appended to the text StringaDare returns, and the GROUP BY built
        ' at the end decides which column combinations produce separate rows.
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' AreeGeografiche is joined only when the coordinator filter is used, because that filter
        ' references AreeGeografiche.IdSedePrincipale; adding the filter without this join would
        ' leave the column unresolved.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both ends, so movements dated exactly on DataInizio or DataFine are
        ' counted; the dates are inserted as StringaData renders them.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"


        ' With BitSede the rows are pinned to the competence and administrative site of the
        ' current rrcd1 row, and the same two columns are added to GROUP BY and ORDER BY below so
        ' totals stay split per site pair.
        Select Case BitSede
            Case True
                sql = sql & vbCrLf & " and ( P.IdSedeCompetenza =" & rrcd1.Fields("idsedecompetenza").Value & ")"
                sql = sql & vbCrLf & " and ( P.IdSedeAmm =" & rrcd1.Fields("idsedeamm").Value & ")"

            Case Else
        End Select

        ' BitProject works the same way for the project column: filter here, then grouping and
        ' ordering below.
        Select Case BitProject
            Case True
                sql = sql & vbCrLf & " and ( P.idprogettorendiconto =" & rrcd1.Fields("idprogettorendiconto").Value & ")"
            Case Else
        End Select

        'copio la query dei movimenti a debito con i filtri di buste o pagamenti riferiti a questa transazione 

        ' deve essere riferito alla predefinita dovendo tenere conto che è la somma delle buste se in buste o per pagamenti se in quella 

        sql = sql & vbCrLf & " and (   EXISTS"
        ' The transaction (same NumeroTransazione and idsede) must contain at least one movement
        ' in the group of the current rrcd1 row, so P may be any other line of that transaction,
        ' such as the counterpart lines booked against other groups.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "

        ' The four EXISTS tests are OR-ed inside one pair of parentheses, so a transaction passes
        ' if any of them finds a record with the same transaction number and site.
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " Exists"
        sql = sql & vbCrLf & " (SELECT   BT.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      bustetesta AS BT INNER JOIN"
        sql = sql & vbCrLf & "           BusteTestaPagamento AS BTP ON BT.IdBusta = BTP.IdBusta "
        sql = sql & vbCrLf & " where (BT.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (BT.IdSedeLocale =  P.IdSede))"

        ' A payment row alone is enough here, without requiring its envelope header to match the
        ' transaction.
        sql = sql & vbCrLf & " OR Exists"
        sql = sql & vbCrLf & " (SELECT   BTP.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      "
        sql = sql & vbCrLf & "           BusteTestaPagamento AS BTP  "
        sql = sql & vbCrLf & " where (BTP.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (BTP.IdSedeLocale =  P.IdSede))"

        ' Purchases are matched on the header's IdSedelocale and must have at least one payment
        ' row joined to them.
        sql = sql & vbCrLf & " OR Exists"
        sql = sql & vbCrLf & " (SELECT   ACQ.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      acquisti AS ACQ INNER JOIN"
        sql = sql & vbCrLf & "           acquistipagamenti AS ACQP ON ACQ.IdAcquisto = ACQP.IdAcquisto "
        sql = sql & vbCrLf & " WHERE (ACQ.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (ACQ.IdSedelocale =  P.IdSede))"

        ' The purchase payment table is matched on its IdSede column, not on IdSedeLocale as used
        ' for the envelope tables.
        sql = sql & vbCrLf & " OR Exists"
        sql = sql & vbCrLf & " (SELECT   ACQP.NumeroTransazione"
        sql = sql & vbCrLf & " FROM      "
        sql = sql & vbCrLf & "           acquistipagamenti AS ACQP  "
        sql = sql & vbCrLf & " WHERE (ACQP.NumeroTransazione =  P.NumeroTransazione) "
        sql = sql & vbCrLf & " AND (ACQP.IdSede =  P.IdSede))"

        sql = sql & vbCrLf & " )"


        ' Site filter precedence: an explicit C_sede wins, and C_Coord is applied only when no
        ' C_sede is given.
        If IsNt(C_sede) = False Then

            ' With Escluso, a competence-site match counts only when the administrative site is
            ' not 1, while an administrative-site match always counts. Example with C_sede = 5:
            ' competence 5/amm 1 is dropped, while competence 5/amm 7 and competence 2/amm 5 are
            ' kept.
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & (C_sede) & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & " " & " Or " & " ( P.idsedeamm= " & (C_sede) & ")"

                sql = sql & vbCrLf & "   )"
            Else
                ' Without Escluso, either site column equal to C_sede is enough, so competence
                ' 5/amm 1 is kept here.
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & (C_sede) & " OR " & " P.idsedeamm= " & (C_sede) & "   )"
                End If
            End If

        ElseIf Not IsNt(C_Coord) Then
            ' The coordinator filter also admits rows whose administrative site lies in an area
            ' whose principal site is C_Coord, through the AreeGeografiche join added above.
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & (C_Coord)
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & (C_Coord)
            sql = sql & vbCrLf & " " & " Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & (C_Coord)
            sql = sql & vbCrLf & "   )"
        End If

        ' Escluso also requires P.loco = 1, on top of whichever site filter was applied.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & (C_Progetto)
            sql = sql & vbCrLf & "   )"
        End If

        ' Keeps only projects listed for area Id_Area in AreaBilProgetti; rows whose
        ' idprogettorendiconto is null cannot match the equality and are dropped.
        If Not IsNt(Id_Area) = True Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & (Id_Area)
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If


        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Single quotes are doubled so the donor text stays one literal; any % or _ it
            ' contains still act as LIKE wildcards, and without them the test behaves like
            ' equality under the column's collation.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Drops every line of any transaction that contains a movement on either account returned
        ' by Id_contoChiusuraP or Id_contoChiusuraE, so those entries do not enter the totals.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & " " & " WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "



        ' G.IDGruppo is grouped but is not an ORDER BY key, so rows equal on all ordering keys but
        ' differing in IDGruppo come back in no guaranteed order.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case True
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "

            Case Else
        End Select

        Select Case BitProject
            Case True
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"


            Case Else
        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case True
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "


            Case Else
        End Select

        Select Case BitProject
            Case True
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

            Case Else
        End Select

        Return sql
    End Function


    ''' <summary>
    ''' Returns the query for transactions that touch the group of the current rrcd1 row and move a
    ''' mastro 3 account in the C.IV groups, excluding transactions that also touch the account
    ''' types listed further down; the shared filters follow StringaQueryDettBuste.
    ''' </summary>
    Private Function StringaQueryDettVarCreditiCash() As String
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  AS P  ON  G.IDGruppo =  P.idgruppo"
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"


        Select Case BitSede
            Case True
                ' CondizioneUguale builds each equality condition from the rrcd1 value, instead of
                ' concatenating the value directly as StringaQueryDettBuste does.
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeCompetenza", rrcd1.Fields("idsedecompetenza").Value)
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeAmm", rrcd1.Fields("idsedeamm").Value)

            Case Else
        End Select

        Select Case BitProject
            Case True
                sql = sql & vbCrLf & CondizioneUguale("P.idprogettorendiconto", rrcd1.Fields("idprogettorendiconto").Value)
            Case Else
        End Select

        'copio la query dei movimenti a debito con i filtri di buste o pagamenti riferiti a questa transazione 

        ' deve essere riferito alla predefinita dovendo tenere conto che è la somma delle buste se in buste o per pagamenti se in quella 

        sql = sql & vbCrLf & " and (   EXISTS"
        ' As in the other query, the transaction must include a movement in the group of the
        ' current rrcd1 row.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "

        'metto che almeno un movimento deve averere in conto banca

        sql = sql & vbCrLf & " and (   EXISTS"
        ' Conti is joined to read idmastro and idgruppi for the account of each line in the
        ' transaction.
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "     INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        If Escluso = True Then
            ' The Escluso pattern is narrower: an idgruppi of 'C.IV.1.2' matches both patterns,
            ' while 'C.IV.1.1' matches only 'C.IV%'.
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If

        sql = sql & vbCrLf & "  ))  "


        ' A transaction is rejected if any of its lines falls in mastro 1 or 4, hits the transfers
        ' or introiti account, or hits one of the optional accounts below; each optional account
        ' adds an OR term only when IsNt returns False for it, so otherwise it narrows nothing.
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           (B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede )"
        sql = sql & vbCrLf & "           and ((C.idmastro = 1) or (C.idmastro = 4)"
        sql = sql & vbCrLf & "  OR (B.idconto = " & (F_ContoTransfers()) & ")"
        If IsNt(F_ContoInviiTraloco) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & (F_ContoInviiTraloco()) & ")"
        End If
        If IsNt(F_ContoInviiDaloco) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & (F_ContoInviiDaloco()) & ")"
        End If

        If IsNt(F_ContoTransfersDaLoco) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & (F_ContoTransfersDaLoco()) & ")"
        End If
        If IsNt(F_ContoPrestitiAProgetti) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & (F_ContoPrestitiAProgetti()) & ")"
        End If
        If IsNt(F_ContoInvii) = False Then
            sql = sql & vbCrLf & "  OR (B.idconto = " & (F_ContoInvii()) & ")"
        End If

        If IsNt(Id_contoDiffCambioP) = False Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & (Id_contoDiffCambioP()) & ")"
        End If
        If IsNt(Id_contoDiffCambioA) = False Then
            sql = sql & vbCrLf & "  OR ( B.idconto = " & (Id_contoDiffCambioA()) & ")"
        End If
        ' The extra closing parenthesis ends the group of OR terms opened with the mastro tests;
        ' the next append closes the subquery and the NOT.
        sql = sql & vbCrLf & "  OR (B.idconto = " & (Id_ContoIntroiti()) & "))"



        sql = sql & vbCrLf & " ))  "

        ' The site, coordinator, Escluso, project, area and donor filters below follow the same
        ' rules as in StringaQueryDettBuste, including C_sede taking precedence over C_Coord.
        If IsNt(C_sede) = False Then

            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & (C_sede) & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & " " & " Or " & " ( P.idsedeamm= " & (C_sede) & ")"

                sql = sql & vbCrLf & "   )"
            Else
                If IsNt(C_sede) = False Then
                    sql = sql & vbCrLf & " AND"
                    sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & (C_sede) & " OR " & " P.idsedeamm= " & (C_sede) & "   )"
                End If
            End If

        ElseIf Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & (C_Coord)
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & (C_Coord)
            sql = sql & vbCrLf & " " & " Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & (C_Coord)
            sql = sql & vbCrLf & "   )"
        End If

        ' P.loco = 1 is required whenever Escluso is set, independent of the site branch taken
        ' above.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & (C_Progetto)
            sql = sql & vbCrLf & "   )"
        End If


        If Not IsNt(Id_Area) = True Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & (Id_Area)
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' As in the other query, the donor text is used as a LIKE pattern after its quotes are
        ' doubled.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If


        ' Grouping and ordering keys are the same as in StringaQueryDettBuste, including the
        ' BitSede and BitProject extras, so both queries return their rows in the same order.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case True
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "

            Case Else
        End Select

        Select Case BitProject
            Case True
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"


            Case Else
        End Select

        ' As above, G.IDGruppo is not an ordering key, so ties on the listed keys have no
        ' guaranteed order.
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "

        Select Case BitSede
            Case True
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "


            Case Else
        End Select

        Select Case BitProject
            Case True
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

            Case Else
        End Select

        Return sql

    End Function


End Module
