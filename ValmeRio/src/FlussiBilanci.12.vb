' Builds SQL text for cash-flow queries that join the groups table gruppicoge and
' GruppiCogeRiclCee to a ledger table, summing two money columns named Incassi and Pagamenti per
' group. StringaDare, StringaAvere and StringaBanche produce the SELECT head. The StringaQuery
' functions append FROM, WHERE, GROUP BY and ORDER BY to that head, driven by module-level state
' such as BitSede, BitProject, BCurr, Escluso, C_sede, C_Coord, C_Progetto, Id_Area, C_Donor and
' the date range. Each query builder writes into the shared module field sql and returns it, so
' each call overwrites the previous text. StringaQueryDettOneriTutti also reads the current row of
' rrcd1, so that recordset has to be positioned on a summary row first.
Partial Module FlussiBilanci
    ''' <summary>
    ''' Returns the summary query for groups with G.idmacro = 4, built on the StringaDare head, and
    ''' leaves the same text in the shared field sql.
    ''' </summary>
    Private Function StringaQueryOneriTutti() As String
        Dim Vero As Boolean = True
        ' The head already lists the optional columns chosen by BitSede and BitProject. The GROUP
        ' BY built below must add exactly the same columns under the same flags, or the database
        ' rejects the non-aggregated select columns.
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' The ledger table name comes from NomeContabilità at run time. The alias P is what every
        ' later filter and subquery refers to.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"
        ' AreeGeografiche is needed only by the coordination filter further down, which reads
        ' AreeGeografiche.IdSedePrincipale; both depend on C_Coord, so that column is never
        ' referenced without the join. Being an inner join, it also drops ledger rows whose
        ' IdSedeAmm has no AreeGeografiche row, even when the C_sede filter is the one applied.
        If IsNt(C_Coord) = False Then sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql & vbCrLf & " WHERE     "
        ' BETWEEN includes both ends, so transactions dated exactly DataInizio or DataFine are
        ' counted. The date literals are produced by StringaData.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio) & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine) & vbCrLf & " )"
        sql = sql & vbCrLf & "           and (G.idmacro = 4)"
        ' A site filter takes precedence over a coordination filter: C_Coord is applied only when
        ' IsNt(C_sede) is True.
        If (IsNt(C_sede) = False) Then
            ' With Escluso, a row matches by competence only if its administering site is not 1.
            ' Example with C_sede = 5: competence 5 with amm 7 is kept, competence 5 with amm 1 is
            ' dropped, and amm 5 is kept whatever the competence. Without Escluso all three rows
            ' are kept.
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf (IsNt(C_Coord) = False) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If

        ' Escluso both narrows the site filter above and keeps only rows with loco = 1.
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        ' Each of the project, area and donor filters is independent, and when several are set
        ' they narrow the result together.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If


        ' Keeps only rows whose reporting project is listed under area Id_Area in AreaBilProgetti.
        ' A row with no project, or with a project outside that area, is dropped.
        If Not (IsNt(Id_Area)) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        ' Keeps rows whose reporting project has a funder whose name matches C_Donor.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Quotes are doubled, so a value like A'B stays inside the literal as A''B. Because
            ' LIKE is used, any % or _ in C_Donor acts as a wildcard.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Drops every ledger row belonging to a transaction (same NumeroTransazione and idsede)
        ' that has any line on Id_contoChiusuraP or Id_contoChiusuraE. The three closing
        ' parentheses end the inner OR, the subquery and the NOT EXISTS group.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"


        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
        sql = sql & vbCrLf & " )))  "

        ' GC.Ordine is grouped as well because ORDER BY sorts on it. G.IDGruppo is grouped but not
        ' sorted, so two groups that agree on every sorted column come back in whatever order the
        ' database picks.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        ' Select Case against the local Vero is the same test as BitSede = True. The identical
        ' blocks in the ORDER BY and in StringaDare must stay in step with this one.
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select


        StringaQueryOneriTutti = sql
    End Function
    ''' <summary>
    ''' Returns the detail query for one summary row: ledger lines of any group in transactions that
    ''' contain a line of rrcd1's IdGruppo, within the same period and filters. rrcd1 must sit on a
    ''' row carrying IdGruppo, plus idsedecompetenza and idsedeamm when BitSede is True and
    ''' idprogettorendiconto when BitProject is True. These are exactly the columns
    ''' StringaQueryOneriTutti yields under the same flags.
    ''' </summary>
    Private Function StringaQueryDettOneriTutti() As String
        Dim Vero As Boolean = True
        sql = StringaDare()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        ' This query names Partitadoppia directly instead of NomeContabilità, both here and in the
        ' subqueries below.
        sql = sql & vbCrLf & " INNER JOIN  Partitadoppia AS P  ON  G.IDGruppo =  P.idgruppo"


        If IsNt(C_Coord) = False Then sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & " )"
        ' Pins the detail to the site pair and project of the summary row. CondizioneUguale turns
        ' a null summary value into IS NULL, so summary rows keyed on null still find their lines.
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeCompetenza", rrcd1.Fields("idsedecompetenza").Value)
                sql = sql & vbCrLf & CondizioneUguale("P.IdSedeAmm", rrcd1.Fields("idsedeamm").Value)
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & CondizioneUguale("P.idprogettorendiconto", rrcd1.Fields("idprogettorendiconto").Value)

        End Select

        ' A ledger row is kept only if its transaction (same NumeroTransazione and idsede) has at
        ' least one line in the summary row's group. The result therefore holds both that group's
        ' own lines and the other lines of the same transactions.
        sql = sql & vbCrLf & " and (   EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM Partitadoppia AS B "
        sql = sql & vbCrLf & "     WHERE"
        sql = sql & vbCrLf & "     B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and B.idgruppo= " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "  ))  "

        If (IsNt(C_sede) = False) Then
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf (IsNt(C_Coord) = False) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not (IsNt(Id_Area)) Then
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
        ' Applies the same closing-account exclusion as the summary queries, here on
        ' Partitadoppia.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"


        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
        sql = sql & vbCrLf & " )))  "

        ' Uses the same grouping list as the summary, so each detail row is one group, split by
        ' site pair and project when flagged, within the selected transactions.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine"
        sql = sql & vbCrLf & " , GC.IDMacro "
        sql = sql & vbCrLf & " , G.IdGruppi"
        sql = sql & vbCrLf & " , GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine"
        sql = sql & vbCrLf & " , GC.IDMacro"
        sql = sql & vbCrLf & " , G.IdGruppi"
        sql = sql & vbCrLf & " , GC.Conto"
        sql = sql & vbCrLf & " , G.BudgetItem "
        sql = sql & vbCrLf & " , G.Dettagli "
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select


        StringaQueryDettOneriTutti = sql
    End Function
    ''' <summary>
    ''' Builds one AND clause comparing Campo with Valore. Example: ("P.IdSedeAmm", 3) gives " and (
    ''' P.IdSedeAmm =3)", while ("P.IdSedeAmm", DBNull.Value) gives " and ( P.IdSedeAmm IS NULL)".
    ''' </summary>
    Private Function CondizioneUguale(ByVal Campo As String, ByVal Valore As Object) As String
        ' A null needs IS NULL because an = comparison with NULL is never true in SQL, so those
        ' rows would otherwise match nothing.
        If Valore Is Nothing OrElse IsDBNull(Valore) Then
            Return " and ( " & Campo & " IS NULL)"
        End If
        ' Valore is inserted through ToString without quotes, so the clause is valid SQL only for
        ' numeric values.
        Return " and ( " & Campo & " =" & Valore.ToString() & ")"
    End Function
    ''' <summary>
    ''' Returns the summary query for groups with G.idmacro = 1. It is built on StringaAvere, so the
    ''' pairs summed into Incassi and Pagamenti are swapped compared with StringaQueryOneriTutti.
    ''' Its site, project, area, donor and closing filters, grouping and ordering match that
    ''' function, plus one extra exclusion.
    ''' </summary>
    Private Function StringaQueryProvNC() As String

        Dim Vero As Boolean = True
        sql = StringaAvere()
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P  ON  G.IDGruppo =  P.idgruppo"

        If IsNt(C_Coord) = False Then sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON  P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & vbCrLf & "  " & StringaData(DataInizio) & vbCrLf & " AND " & vbCrLf & " " & StringaData(DataFine) & vbCrLf & " )"
        sql = sql & vbCrLf & "           and (G.idmacro = 1)"
        ' Drops whole transactions that have any line on an account with idmastro = 3 whose
        ' idgruppi matches the pattern. Under Escluso the pattern 'C.IV%.2' is narrower than
        ' 'C.IV%': an account coded C.IV.1.2 matches both, C.IV.1.1 matches only the broad one, so
        ' fewer transactions are excluded.
        sql = sql & vbCrLf & " and NOT ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "           INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql & vbCrLf & "           WHERE"
        sql = sql & vbCrLf & "           B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "           and B.idsede =  P.idsede"
        If Escluso = True Then
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql & vbCrLf & " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql & vbCrLf & " ))  "

        If (IsNt(C_sede) = False) Then
            If IsNt(C_sede) = False And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_sede & ")"
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (P.IdSedeCompetenza = " & C_sede & " OR  P.idsedeamm= " & C_sede & "   )"
            End If
        ElseIf (IsNt(C_Coord) = False) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        End If
        If Escluso = True Then
            sql = sql & vbCrLf & " AND (P.loco = 1)"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not (IsNt(Id_Area)) Then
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
        ' Applies the same closing-account exclusion as StringaQueryOneriTutti, on the
        ' NomeContabilità table.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"


        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
        sql = sql & vbCrLf & " )))  "

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select

        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " GC.Ordine, GC.IDMacro, "
        sql = sql & vbCrLf & " G.IdGruppi, "
        sql = sql & vbCrLf & " GC.Conto"
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        Select Case BitSede
            Case Vero
                sql = sql & vbCrLf & ",  P.IdSedeCompetenza "
                sql = sql & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                sql = sql & vbCrLf & ",  P.idprogettorendiconto"

        End Select


        StringaQueryProvNC = sql
    End Function
    ''' <summary>
    ''' Builds the SELECT head: group descriptors plus two sums, followed by the optional site and
    ''' project columns in the order the GROUP BY builders repeat them. The text is returned through
    ''' the function name, not through sql.
    ''' </summary>
    Private Function StringaDare() As String
        Dim Vero As Boolean = True

        StringaDare = " SELECT     "
        StringaDare = StringaDare & vbCrLf & "  GC.IDMacro, "
        StringaDare = StringaDare & vbCrLf & " G.IdGruppi, "
        StringaDare = StringaDare & vbCrLf & " GC.Conto As conto"
        StringaDare = StringaDare & vbCrLf & ", G.IDGruppo "
        StringaDare = StringaDare & vbCrLf & ", G.BudgetItem "
        StringaDare = StringaDare & vbCrLf & ", G.Dettagli "

        ' BCurr picks the amount pair to sum: DareBLoco and AvereBLoco when True, Eurodepositi and
        ' Europrelievi otherwise. Here the first column of each pair becomes Incassi.
        If BCurr Then
            StringaDare = StringaDare & vbCrLf & ", SUM( P.DareBLoco) AS Incassi "
            StringaDare = StringaDare & vbCrLf & ", SUM( P.AvereBLoco) AS Pagamenti "
        Else
            StringaDare = StringaDare & vbCrLf & ", SUM( P.Eurodepositi) AS Incassi "
            StringaDare = StringaDare & vbCrLf & ", SUM( P.Europrelievi) AS Pagamenti "
        End If

        ' These optional columns must match the ones every caller appends to GROUP BY under the
        ' same flags.
        Select Case BitSede
            Case Vero
                StringaDare = StringaDare & vbCrLf & ",  P.IdSedeCompetenza "
                StringaDare = StringaDare & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                StringaDare = StringaDare & vbCrLf & ",  P.idprogettorendiconto"

        End Select
    End Function
    ''' <summary>
    ''' Yields the same columns and sums as StringaDare, and additionally sets the module field
    ''' Stringa as a side effect.
    ''' </summary>
    Private Function StringaBanche() As String
        Dim Vero As Boolean = True

        Stringa = "Starting Cash Balances"
        StringaBanche = " SELECT     "
        StringaBanche = StringaBanche & vbCrLf & "GC.IDMacro "
        StringaBanche = StringaBanche & vbCrLf & ", G.IdGruppi "
        StringaBanche = StringaBanche & vbCrLf & ", GC.Conto As conto"
        StringaBanche = StringaBanche & vbCrLf & ", G.IDGruppo "
        StringaBanche = StringaBanche & vbCrLf & ", G.BudgetItem "
        StringaBanche = StringaBanche & vbCrLf & ", G.Dettagli "
        If BCurr Then
            StringaBanche = StringaBanche & vbCrLf & ", SUM( P.DareBLoco) AS Incassi "
            StringaBanche = StringaBanche & vbCrLf & ", SUM( P.AvereBLoco) AS Pagamenti  "
        Else
            StringaBanche = StringaBanche & vbCrLf & ", SUM( P.Eurodepositi) AS Incassi "
            StringaBanche = StringaBanche & vbCrLf & ", SUM( P.Europrelievi) AS Pagamenti  "
        End If
        Select Case BitSede
            Case Vero
                StringaBanche = StringaBanche & vbCrLf & ",  P.IdSedeCompetenza "
                StringaBanche = StringaBanche & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                StringaBanche = StringaBanche & vbCrLf & ",  P.idprogettorendiconto"

        End Select
    End Function
    ''' <summary>
    ''' Mirrors StringaDare with each pair swapped. Example with BCurr True: a line with DareBLoco
    ''' 100 and AvereBLoco 0 adds 100 to Incassi under StringaDare, but 100 to Pagamenti here.
    ''' </summary>
    Private Function StringaAvere() As String
        Dim Vero As Boolean = True

        StringaAvere = " SELECT     "
        StringaAvere = StringaAvere & vbCrLf & "  GC.IDMacro, "
        StringaAvere = StringaAvere & vbCrLf & " G.IdGruppi, "
        StringaAvere = StringaAvere & vbCrLf & " GC.Conto As conto"
        StringaAvere = StringaAvere & vbCrLf & ", G.IDGruppo "
        StringaAvere = StringaAvere & vbCrLf & ", G.BudgetItem "
        StringaAvere = StringaAvere & vbCrLf & ", G.Dettagli "

        ' The Incassi and Pagamenti aliases are kept the same as in StringaDare, so code reading
        ' the result by column name works with either head.
        If BCurr Then
            StringaAvere = StringaAvere & vbCrLf & ", SUM( P.AvereBLoco) AS Incassi "
            StringaAvere = StringaAvere & vbCrLf & ", SUM( P.DareBLoco) AS Pagamenti "
        Else
            StringaAvere = StringaAvere & vbCrLf & ", SUM( P.Europrelievi) AS Incassi "
            StringaAvere = StringaAvere & vbCrLf & ", SUM( P.Eurodepositi) AS Pagamenti "
        End If
        Select Case BitSede
            Case Vero
                StringaAvere = StringaAvere & vbCrLf & ",  P.IdSedeCompetenza "
                StringaAvere = StringaAvere & vbCrLf & ",  P.IdSedeAmm "
        End Select
        Select Case BitProject
            Case Vero
                StringaAvere = StringaAvere & vbCrLf & ",  P.idprogettorendiconto"

        End Select
    End Function

End Module
