' Builds SQL text for project-level balance reports over a ledger table chosen by Escluso, giving
' one row per project with debit, credit and balance totals plus a Loco column. Both methods write
' into the shared fields sql and stringaUtile. They read form state: the DataInizio and DataFine
' text boxes, Check3 and Check7, and the filter fields C_Sede, C_Coord, C_Stato, C_Progetto,
' Id_Area and C_Donor. StringaQueryBilancio assigns NomeContabilità itself, while
' StringaQueryBilancioSelContiCp only reads it, so the second method uses the table name left by
' whatever ran before it. Each call restarts sql from scratch, so the next call replaces the text
' a previous call returned.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a grouped query over ledger lines whose group has idMacro 1 or 4 and whose date
    ''' falls in the chosen range. The correlated Loco subquery repeats the date, office and
    ''' opening/closing filters and also keeps only lines with idsedeamm above 1, so Loco sums a
    ''' subset of the lines behind SaldoEuro.
    ''' </summary>
    Private Function StringaQueryBilancio() As String

        ' stringa comune per ogni stampa sul bilancio
        If Escluso = True Then
            NomeContabilità = "PN_loco"
        Else
            NomeContabilità = "Partitadoppia"
        End If
        ' Assigning rather than appending discards whatever an earlier query left in the shared
        ' sql field.
        sql = " SELECT     "

        sql &= vbCrLf & " SUM(P.Eurodepositi) AS DebitEuro "
        sql &= vbCrLf & ", SUM(P.Europrelievi) AS CreditEuro "
        sql &= vbCrLf & ", SUM(P.Eurodepositi-P.Europrelievi) AS SaldoEuro "

        'Local
        sql &= vbCrLf & ", (Select SUM(Eurodepositi-Europrelievi) AS LocoEuro "

        ' The scalar subquery opened above is correlated on P.idprogettorendiconto, a GROUP BY
        ' column, so it is evaluated per project group. Like any SQL SUM over no rows, it yields
        ' NULL when no line qualifies.
        sql &= vbCrLf & "          FROM gruppicoge AS GG "
        sql &= vbCrLf & "          INNER JOIN  " & NomeContabilità & " AS BB ON GG.IDGruppo = BB.idgruppo"

        sql &= vbCrLf & "          where idprogettorendiconto = P.idprogettorendiconto"
        sql &= vbCrLf & "          AND     "
        sql &= vbCrLf & "          (GG.idMacro = 1 or GG.idmacro=4)     "
        sql &= vbCrLf & "          AND     "
        ' This is the only condition that separates Loco from the outer totals. The other
        ' conditions mirror the outer WHERE.
        sql &= vbCrLf & "          (BB.idsedeamm >  1 ) "
        sql &= vbCrLf & "          AND     "
        sql &= vbCrLf & "          (BB.DataTransazione BETWEEN "
        ' CDate throws when the text box does not hold a valid date, so an empty or malformed
        ' DataInizio or DataFine stops the query from being built. BETWEEN includes both end
        ' dates.
        sql &= vbCrLf & "           " & StringaData(CDate(DataInizio.Text))
        sql &= vbCrLf & "          AND "
        sql &= vbCrLf & "          " & StringaData(CDate(DataFine.Text))
        sql &= vbCrLf & "          )"
        ' Office filters are exclusive: C_Sede takes precedence over C_Coord, which takes
        ' precedence over C_Stato. At most one block is emitted, and none when IsNt is True for
        ' all three.
        If IsNt(C_Sede) = False Then
            sql &= vbCrLf & "          and ("
            sql &= vbCrLf & "           BB.idsedecompetenza= " & C_Sede
            ' With ConField set, a line also matches through its administering office, not only
            ' its office of competence. For example, a line with idsedecompetenza 5 and idsedeamm
            ' 7 counts for C_Sede 7 only when ConField is True.
            If ConField = True Then
                sql &= vbCrLf & "           OR BB.idsedeamm= " & C_Sede
            End If
            sql &= vbCrLf & "            )"
        ElseIf IsNt(C_Coord) = False Then

            sql &= vbCrLf & "          and ("
            sql &= vbCrLf & "           BB.idsedecompetenza= " & C_Coord
            ' The coordination office is looked up in AreeGeografiche from the line's
            ' administering office, inside this subquery.
            sql &= vbCrLf & "          OR EXISTS (SELECT AG.IdSede FROM AreeGeografiche AS AG WHERE AG.IdSede = BB.IdSedeAmm AND AG.IdSedePrincipale = " & C_Coord & ")"
            sql &= vbCrLf & "           Or "
            sql &= vbCrLf & "           BB.idsedeamm= " & C_Coord
            sql &= vbCrLf & "            )"

        ElseIf IsNt(C_Stato) = False Then
            ' With Check7 unchecked and Escluso False, the clause comes from SediBilAmm; in every
            ' other case SediBilSoloAmm supplies it. The alias argument, "BB" here, names the
            ' table the returned text is applied to.
            If Check7.CheckState = CheckState.Unchecked And Escluso = False Then

                If IsNt(C_Stato) = False Then


                    stringaUtile = SediBilAmm("BB", C_Stato)


                    sql &= vbCrLf & "          and "
                    sql &= vbCrLf & stringaUtile

                End If
            Else
                stringaUtile = SediBilSoloAmm("BB", C_Stato)


                sql &= vbCrLf & "          and "
                sql &= vbCrLf & stringaUtile
            End If


        End If


        ' Check3 switches between two transaction-level tests. When checked, only transactions
        ' containing a line on the Id_contoApertura account are kept. When unchecked, any
        ' transaction with a line on the Id_contoChiusuraP or Id_contoChiusuraE account is
        ' dropped. A transaction is matched by NumeroTransazione together with idsede, so equal
        ' numbers at different offices stay distinct.
        If Check3.CheckState = CheckState.Checked Then
            sql &= vbCrLf & "  and ( EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = BB.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = BB.idsede"
            sql &= vbCrLf & "  and ("
            sql &= vbCrLf & "  b.idconto = " & Id_contoApertura()

            sql &= vbCrLf & "  )))  "

        Else
            sql &= vbCrLf & "  and (NOT EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = BB.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = BB.idsede"
            sql &= vbCrLf & "  and ("

            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
            sql &= vbCrLf & "  or"
            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraE()
            sql &= vbCrLf & "  )))  "
        End If

        ' The alias names the subquery's column in the result set.
        sql &= vbCrLf & " ) as Loco"

        ' TitoloBreve and IdProgettoRendiconto are the only non-aggregated outputs, and both are
        ' repeated in GROUP BY, as SQL requires.
        sql &= vbCrLf & ", TitoloBreve "
        sql &= vbCrLf & ", IdProgettoRendiconto "
        sql &= vbCrLf & " FROM         "
        sql &= vbCrLf & " gruppicoge AS G "
        sql &= vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON G.IDGruppo = P.idgruppo"
        ' The inner join to PROGETTI also drops ledger lines whose IdProgettoRendiconto has no
        ' matching project row.
        sql &= vbCrLf & " INNER JOIN  PROGETTI ON Progetti.id = p.IdProgettoRendiconto"
        ' The coordination filter in the outer WHERE names AreeGeografiche without joining it,
        ' so this join must stay under the same condition. As
        ' an inner join it also drops lines whose administering office has no AreeGeografiche row.
        If IsNt(C_Coord) = False Then
            sql &= vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql &= vbCrLf & " WHERE     "
        sql &= vbCrLf & " (G.idMacro = 1 or G.idmacro=4)     "
        sql &= vbCrLf & " AND     "
        sql &= vbCrLf & " (P.DataTransazione BETWEEN "
        sql &= vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql &= vbCrLf & " AND "
        sql &= vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql &= vbCrLf & " )"



        ' This is the same Check3 test used inside Loco, now correlated to P, so the outer totals
        ' and Loco exclude the same transactions.
        If Check3.CheckState = CheckState.Checked Then
            sql &= vbCrLf & "  and ( EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = P.idsede"
            sql &= vbCrLf & "  and ("
            sql &= vbCrLf & "  b.idconto = " & Id_contoApertura()

            sql &= vbCrLf & "  )))  "
        Else
            sql &= vbCrLf & "  and (NOT EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = P.idsede"
            sql &= vbCrLf & "  and ("

            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
            sql &= vbCrLf & "  or"
            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraE()

            sql &= vbCrLf & "  )))  "
        End If

        ' Repeats the office filter on alias P. Keeping it identical to the BB version keeps Loco
        ' within the lines counted by SaldoEuro.
        If IsNt(C_Sede) = False Then
            sql &= vbCrLf & " and ("
            sql &= vbCrLf & "  P.idsedecompetenza= " & C_Sede
            If ConField = True Then
                sql &= vbCrLf & "  OR P.idsedeamm= " & C_Sede
            End If
            sql &= vbCrLf & "   )"
        ElseIf IsNt(C_Coord) = False Then

            sql &= vbCrLf & " and ("
            sql &= vbCrLf & "  P.idsedecompetenza= " & C_Coord
            ' Refers to AreeGeografiche by table name, which resolves only because of the
            ' conditional join added above for the same C_Coord case.
            sql &= vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql &= vbCrLf & "  Or "
            sql &= vbCrLf & "  P.idsedeamm= " & C_Coord
            sql &= vbCrLf & "   )"

        ElseIf IsNt(C_Stato) = False Then
            If Check7.CheckState = CheckState.Unchecked And Escluso = False Then

                If IsNt(C_Stato) = False Then


                    ' This is the same SediBilAmm/SediBilSoloAmm choice as in Loco, passed alias P
                    ' so the clause targets the outer rows.
                    stringaUtile = SediBilAmm("P", C_Stato)
                    sql &= vbCrLf & " and "
                    sql &= vbCrLf & stringaUtile

                End If
            Else
                stringaUtile = SediBilSoloAmm("P", C_Stato)


                sql &= vbCrLf & " and "
                sql &= vbCrLf & stringaUtile
            End If


        End If
        ' With Escluso set, the outer rows are also limited to idsedeamm above 1, so SaldoEuro and
        ' Loco then sum the same lines. For example, a project with balance 100 on idsedeamm 1 and
        ' 40 on idsedeamm 3 gives SaldoEuro 140 and Loco 40 normally, but SaldoEuro 40 when
        ' Escluso is True.
        If Escluso = True Then
            sql &= vbCrLf & " and P.idsedeamm > 1"
        End If


        ' C_Progetto restricts only the outer rows. Loco needs no copy of this filter because it
        ' is already correlated on the project id.
        If IsNt(C_Progetto) = False Then
            sql &= vbCrLf & " and ("
            sql &= vbCrLf & "  P.idprogettorendiconto= " & C_Progetto
            sql &= vbCrLf & "   )"
        End If

        ' Keeps projects listed in AreaBilProgetti under the chosen Id_Area. A project listed
        ' twice still counts once, since EXISTS only tests for presence.
        If IsNt(Id_Area) = False Then
            sql &= vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql &= vbCrLf & " where IdAreaBil =" & Id_Area
            sql &= vbCrLf & " and  "

            sql &= vbCrLf & "  P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql &= vbCrLf & "  ) "
        End If
        ' Single quotes in C_Donor are doubled to keep the literal closed. The characters % and _
        ' are left as they are, so the value acts as a LIKE pattern; without wildcards it must
        ' match the donor name as a whole.
        If IsNt(C_Donor) = False Then
            sql &= vbCrLf & " and ( EXISTS"
            sql &= vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql &= vbCrLf & "    WHERE"
            sql &= vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql &= vbCrLf & "       and ("
            sql &= vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql &= vbCrLf & "   )))  "
        End If
        ' Grouping yields one row per project. Ordering by title then id keeps projects that share
        ' a short title apart, in a repeatable order.
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " TitoloBreve "
        sql &= vbCrLf & ", IdProgettoRendiconto "
        sql &= vbCrLf & " Order BY "
        sql &= vbCrLf & " TitoloBreve "
        sql &= vbCrLf & ", IdProgettoRendiconto "

        Return sql
    End Function
    ''' <summary>
    ''' Has the same shape as StringaQueryBilancio, but selects transactions that touch group
    ''' 498001, 782001 or 420001 instead of filtering the outer rows by idMacro. NomeContabilità is
    ''' not assigned here, so it must already hold a table name, for example one set by an earlier
    ''' StringaQueryBilancio call.
    ''' </summary>
    Private Function StringaQueryBilancioSelContiCp() As String
        ' stringa comune per ogni stampa sul bilancio

        sql = " SELECT     "

        sql &= vbCrLf & " SUM(P.Eurodepositi) AS DebitEuro "
        sql &= vbCrLf & ", SUM(P.Europrelievi) AS CreditEuro "
        sql &= vbCrLf & ", SUM(P.Eurodepositi-P.Europrelievi) AS SaldoEuro "

        'Local
        sql &= vbCrLf & ", (Select SUM(Eurodepositi-Europrelievi) AS LocoEuro "

        sql &= vbCrLf & "          FROM gruppicoge AS GG "
        sql &= vbCrLf & "          INNER JOIN  " & NomeContabilità & " AS BB ON GG.IDGruppo = BB.idgruppo"

        sql &= vbCrLf & "          where idprogettorendiconto = P.idprogettorendiconto"
        sql &= vbCrLf & "          AND     "
        sql &= vbCrLf & "          (GG.idMacro = 1 or GG.idmacro=4)     "
        sql &= vbCrLf & "          AND     "
        ' As in the other method, this condition is what distinguishes Loco from the outer sums.
        sql &= vbCrLf & "          (BB.idsedeamm >  1 ) "
        sql &= vbCrLf & "          AND     "
        sql &= vbCrLf & "          (BB.DataTransazione BETWEEN "
        sql &= vbCrLf & "           " & StringaData(CDate(DataInizio.Text))
        sql &= vbCrLf & "          AND "
        sql &= vbCrLf & "          " & StringaData(CDate(DataFine.Text))
        sql &= vbCrLf & "          )"
        If IsNt(C_Sede) = False Then
            sql &= vbCrLf & "          and ("
            sql &= vbCrLf & "           BB.idsedecompetenza= " & C_Sede
            If ConField = True Then
                sql &= vbCrLf & "           OR BB.idsedeamm= " & C_Sede
            End If
            sql &= vbCrLf & "            )"
        ElseIf IsNt(C_Coord) = False Then

            sql &= vbCrLf & "          and ("
            sql &= vbCrLf & "           BB.idsedecompetenza= " & C_Coord
            ' The coordination office is looked up in AreeGeografiche from the line's
            ' administering office, inside this subquery.
            sql &= vbCrLf & "          OR EXISTS (SELECT AG.IdSede FROM AreeGeografiche AS AG WHERE AG.IdSede = BB.IdSedeAmm AND AG.IdSedePrincipale = " & C_Coord & ")"
            sql &= vbCrLf & "           Or "
            sql &= vbCrLf & "           BB.idsedeamm= " & C_Coord
            sql &= vbCrLf & "            )"

        ElseIf IsNt(C_Stato) = False Then

            ' Same branch rules as the first method: SediBilAmm only when Check7 is unchecked and
            ' Escluso is False, otherwise SediBilSoloAmm.
            If Check7.CheckState = CheckState.Unchecked And Escluso = False Then

                If IsNt(C_Stato) = False Then


                    stringaUtile = SediBilAmm("BB", C_Stato)

                    sql &= vbCrLf & "          and "
                    sql &= vbCrLf & stringaUtile

                End If
            Else
                stringaUtile = SediBilSoloAmm("BB", C_Stato)


                sql &= vbCrLf & "          and "
                sql &= vbCrLf & stringaUtile
            End If


        End If


        If Check3.CheckState = CheckState.Checked Then
            sql &= vbCrLf & "  and ( EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = BB.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = BB.idsede"
            sql &= vbCrLf & "  and ("
            sql &= vbCrLf & "  b.idconto = " & Id_contoApertura()

            sql &= vbCrLf & "  )))  "

        Else
            sql &= vbCrLf & "  and (NOT EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = BB.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = BB.idsede"
            sql &= vbCrLf & "  and ("

            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
            sql &= vbCrLf & "  or"
            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraE()
            sql &= vbCrLf & "  )))  "
        End If
        ' Loco here counts only the lines posted to the three listed groups. The outer sums take
        ' every line of a transaction that contains such a line, so SaldoEuro can also include
        ' that transaction's other lines.
        sql &= vbCrLf & "  and ("
        sql &= vbCrLf & "  GG.IdGruppo = 498001"
        sql &= vbCrLf & "  or"
        sql &= vbCrLf & "  GG.IdGruppo = 782001"
        sql &= vbCrLf & "  or"
        sql &= vbCrLf & "  GG.IdGruppo = 420001"
        sql &= vbCrLf & "  )  "

        sql &= vbCrLf & " ) as Loco"

        sql &= vbCrLf & ", TitoloBreve "
        sql &= vbCrLf & ", IdProgettoRendiconto "
        sql &= vbCrLf & " FROM         "
        sql &= vbCrLf & " gruppicoge AS G "
        sql &= vbCrLf & " INNER JOIN  " & NomeContabilità & " AS P ON G.IDGruppo = P.idgruppo"
        sql &= vbCrLf & " INNER JOIN  PROGETTI ON Progetti.id = p.IdProgettoRendiconto"
        If IsNt(C_Coord) = False Then
            sql &= vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        ' Unlike StringaQueryBilancio, the outer WHERE has no idMacro condition. Rows are chosen
        ' by the transaction-level EXISTS on the three groups further down.
        sql &= vbCrLf & " WHERE     "
        sql &= vbCrLf & " (P.DataTransazione BETWEEN "
        sql &= vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql &= vbCrLf & " AND "
        sql &= vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql &= vbCrLf & " )"

        If Check3.CheckState = CheckState.Checked Then
            sql &= vbCrLf & "  and ( EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = P.idsede"
            sql &= vbCrLf & "  and ("
            sql &= vbCrLf & "  b.idconto = " & Id_contoApertura()

            sql &= vbCrLf & "  )))  "
        Else
            sql &= vbCrLf & "  and (NOT EXISTS"

            sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql &= vbCrLf & "   WHERE"
            sql &= vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
            sql &= vbCrLf & "  and B.idsede = P.idsede"
            sql &= vbCrLf & "  and ("

            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
            sql &= vbCrLf & "  or"
            sql &= vbCrLf & "  b.idconto = " & Id_contoChiusuraE()

            sql &= vbCrLf & "  )))  "
        End If
        ' Keeps every line of a transaction in which at least one line is posted to one of the
        ' three groups, matched by NumeroTransazione and idsede.
        sql &= vbCrLf & "  and ( EXISTS"

        sql &= vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
        sql &= vbCrLf & "  and B.idsede = P.idsede"
        sql &= vbCrLf & "  and ("

        sql &= vbCrLf & "  b.IdGruppo = 498001"
        sql &= vbCrLf & "  or"
        sql &= vbCrLf & "  b.IdGruppo = 782001"
        sql &= vbCrLf & "  or"
        sql &= vbCrLf & "  b.IdGruppo = 420001"
        sql &= vbCrLf & "  )))  "


        If IsNt(C_Sede) = False Then
            sql &= vbCrLf & " and ("
            sql &= vbCrLf & "  P.idsedecompetenza= " & C_Sede
            If ConField = True Then
                sql &= vbCrLf & "  OR P.idsedeamm= " & C_Sede
            End If
            sql &= vbCrLf & "   )"
        ElseIf IsNt(C_Coord) = False Then

            sql &= vbCrLf & " and ("
            sql &= vbCrLf & "  P.idsedecompetenza= " & C_Coord
            sql &= vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql &= vbCrLf & "  Or "
            sql &= vbCrLf & "  P.idsedeamm= " & C_Coord
            sql &= vbCrLf & "   )"

        ElseIf IsNt(C_Stato) = False Then
            If Check7.CheckState = CheckState.Unchecked And Escluso = False Then

                If IsNt(C_Stato) = False Then


                    stringaUtile = SediBilAmm("P", C_Stato)
                    sql &= vbCrLf & " and "
                    sql &= vbCrLf & stringaUtile

                End If
            Else
                stringaUtile = SediBilSoloAmm("P", C_Stato)


                sql &= vbCrLf & " and "
                sql &= vbCrLf & stringaUtile
            End If


        End If
        ' The other method appends a fixed idsedeamm condition; this one takes its clause from
        ' StampaRicevuta.ESoloLocoRifatta(C_Sede). That text is appended with no vbCrLf, so it has
        ' to bring its own leading space and connective.
        If Escluso = True Then
            sql &= StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If

        ' The project, area and donor filters below match those in StringaQueryBilancio and apply
        ' only to the outer rows. Loco is tied to the project through its correlation.
        If IsNt(C_Progetto) = False Then
            sql &= vbCrLf & " and ("
            sql &= vbCrLf & "  P.idprogettorendiconto= " & C_Progetto
            sql &= vbCrLf & "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql &= vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql &= vbCrLf & " where IdAreaBil =" & Id_Area
            sql &= vbCrLf & " and  "

            sql &= vbCrLf & "  P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql &= vbCrLf & "  ) "
        End If
        If IsNt(C_Donor) = False Then
            sql &= vbCrLf & " and ( EXISTS"
            sql &= vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql &= vbCrLf & "    WHERE"
            sql &= vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql &= vbCrLf & "       and ("
            sql &= vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql &= vbCrLf & "   )))  "
        End If
        ' The grouping and ordering keys match StringaQueryBilancio, so both methods return the
        ' same columns in the same order, one row per project.
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " TitoloBreve "
        sql &= vbCrLf & ", IdProgettoRendiconto "
        sql &= vbCrLf & " Order BY "
        sql &= vbCrLf & " TitoloBreve "
        sql &= vbCrLf & ", IdProgettoRendiconto "

        Return sql
    End Function

End Class
