' Rebuilds reporting views over PartitadoppiaValuta on the shared connection cn, each time by
' dropping the named view and creating it again with the caller's dates and filters written into
' the SQL text as literals. CaricaValutaMastri produces MastriAccesValute, a ledger that can open
' with summed carry-forward rows before the period's own movements. EstraiValutaAperture and
' EstraiValutaApertureBItems both produce a view named EstraiValutaAperture holding the
' non-opening lines of transactions that also post to the opening account, the first keyed on
' idgruppo and the second on idconto, so whichever ran last defines that view.
' EstraiValutaSottoconto lists one account's lines together with their counter-entries. All of
' them build the statement in the module-level sql variable and let no error reach the caller.
Imports ADODB
Partial Module StampaRicevutaValuta



    ''' <summary>
    ''' Parameters are only read. C_Progetto, C_Sede and C_SedeAmm each add an equality filter and
    ''' force their real column into the output when IsNt returns False for them; MastroInizio and
    ''' MastroFine filter budgetitem only as a pair. The same filters are written into both the
    ''' carry-forward and the period SELECT so the two parts cover the same rows.
    ''' </summary>
    Public Sub CaricaValutaMastri(ByRef DataBilancio As Date, ByRef datainizio As Date, ByRef datafine As Date, _
    ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, _
    ByRef C_SedeAmm As Integer)

        ' The drop fails when the view does not exist yet, for example on a first run; ignoring
        ' that error lets the create still follow.
        On Error Resume Next


        sql = "drop view MastriAccesValute"
        cn.Execute(sql)


        sql = " CREATE VIEW [MastriAccesValute] AS "

        Dim DataInizioPrec As Date
        ' Subtracting one day through DateSerial rolls over month and year: a start on day 1 of
        ' March gives Day 0, which DateSerial turns into the last day of February, so the
        ' carry-forward ends exactly where the period begins.
        DataInizioPrec = DateSerial(Year(datainizio), Month(datainizio), Day(datainizio) - 1)

        ' L0 only does Resume Next, so from here any error, including a failing CREATE VIEW, skips
        ' to the next statement and the sub ends normally; the old view has already been dropped
        ' by then.
        On Error GoTo L0

        ' The carry-forward part exists only when the balance date lies before the period start;
        ' with DataBilancio equal to or after datainizio the view holds only the period's rows.
        If DataBilancio < datainizio Then

            sql = sql & vbNewLine & " SELECT "
            sql = sql & vbNewLine & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,gruppicoge.idgruppo,"
            sql = sql & vbNewLine & " gruppicoge.budgetitem,"
            sql = sql & vbNewLine & " gruppicoge.Dettagli,"
            sql = sql & vbNewLine & " gruppicoge.IDMacro,"
            sql = sql & StringaData(datainizio) & " As DataInizio,"
            sql = sql & StringaData(datafine) & " As Datafine,"
            sql = sql & vbNewLine & " PartitadoppiaValuta.IdProgetto, "
            sql = sql & vbNewLine & " PartitadoppiaValuta.IDContatto, "

            ' With currency grouping off, the constant 1001 replaces IdValuta and IdValuta is left
            ' out of the GROUP BY, so movements in every currency sum into one row per remaining
            ' key.
            If RaggruppaValuta = True Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.IdValuta,"
            Else
                sql = sql & vbNewLine & " 1001 as IdValuta,"
            End If

            ' A filtered sede keeps the real column, since all rows then share that value;
            ' otherwise 0 is emitted and the column stays out of the GROUP BY, so the
            ' carry-forward collapses across sedi. The next two blocks apply the same rule to
            ' idsedeamm and idprogettorendiconto.
            If RaggruppaSede = True Or IsNt(C_Sede) = False Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza,"
            Else : sql = sql & vbNewLine & " 0 as idsedecompetenza,"
            End If

            If RaggruppaSedeAmm = True Or IsNt(C_SedeAmm) = False Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.idsedeamm,"
            Else : sql = sql & vbNewLine & " 0 as idsedeamm,"
            End If
            If RaggruppaProgetto = True Or IsNt(C_Progetto) = False Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto,"
            Else : sql = sql & vbNewLine & " 0 as idprogettorendiconto,"
            End If
            ' The carry-forward row is dated at the period start rather than at any real
            ' transaction date, and its NumeroTransazione is 0.
            sql = sql & StringaData(datainizio) & " AS DataTransazione,"
            sql = sql & vbNewLine & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbNewLine & " ' ' as Ref_Nr,"
            ' Example: earlier deposits of 100 and 50 and a withdrawal of 30 in the same grouping
            ' become one row with ImportoDepositi 150.00 and importoprelievi 30.00; each sum is
            ' cast to decimal(18,2).
            sql = sql & vbNewLine & " cast(Sum(PartitadoppiaValuta.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbNewLine & " cast(Sum(PartitadoppiaValuta.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbNewLine & " cast(Sum(PartitadoppiaValuta.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbNewLine & " cast(Sum(PartitadoppiaValuta.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            sql = sql & vbNewLine & " 0 as NumeroTransazione"
            sql = sql & vbNewLine & " From PartitadoppiaValuta inner join gruppicoge on gruppicoge.idgruppo = PartitadoppiaValuta.idgruppo"
            sql = sql & vbNewLine & " where "
            sql = sql & vbNewLine & " ( "
            ' BETWEEN is inclusive at both ends, covering the balance date through DataInizioPrec.
            sql = sql & vbNewLine & " PartitadoppiaValuta.DataTransazione between " & StringaData(DataBilancio)
            sql = sql & vbNewLine & " And " & StringaData(DataInizioPrec)
            sql = sql & vbNewLine & " ) "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbNewLine & " And "
                sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
            End If



            If IsNt(C_Sede) = False Then
                sql = sql & vbNewLine & " And "
                sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede     ' sede competenza
            End If
            If IsNt(C_SedeAmm) = False Then
                sql = sql & vbNewLine & " And "
                sql = sql & vbNewLine & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
            End If

            ' With only one bound given, no budgetitem filter is added. Doubling single quotes
            ' keeps a quote inside a code from ending the SQL string literal.
            If IsNt(MastroInizio) = False And IsNt(MastroFine) = False Then
                sql = sql & vbNewLine & " And "
                sql = sql & vbNewLine & " gruppicoge.budgetitem between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If
            ' Every non-aggregated column of the SELECT above must appear here; the conditional
            ' entries mirror the conditions that chose the real column instead of a constant.
            sql = sql & vbNewLine & " GROUP BY "

            sql = sql & vbNewLine & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,gruppicoge.idgruppo,"
            sql = sql & vbNewLine & " gruppicoge.budgetitem,"
            sql = sql & vbNewLine & " gruppicoge.Dettagli,"
            sql = sql & vbNewLine & " PartitadoppiaValuta.idprogetto, "
            sql = sql & vbNewLine & " PartitadoppiaValuta.IDContatto,"
            If RaggruppaSede = True Or IsNt(C_Sede) = False Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza,"
            End If
            If RaggruppaSedeAmm = True Or IsNt(C_SedeAmm) = False Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.idsedeamm,"
            End If

            If RaggruppaValuta = True Then sql = sql & vbNewLine & " PartitadoppiaValuta.IdValuta,"

            If RaggruppaProgetto = True Or IsNt(C_Progetto) = False Then
                sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto,"
            End If
            ' IDMacro closes the list without a trailing comma, which is why each conditional
            ' entry above carries its own comma.
            sql = sql & vbNewLine & " gruppicoge.IDMacro"
            ' This part and the next must have the same 22 columns in the same order. UNION ALL
            ' keeps every row, including identical movements within the period.
            sql = sql & vbNewLine & " UNION ALL "
        End If


        ' The period part emits the real IdValuta, sede, sede amm and progetto columns regardless
        ' of the grouping flags, one row per movement.
        sql = sql & vbNewLine & " SELECT "
        sql = sql & vbNewLine & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,gruppicoge.idgruppo,"
        sql = sql & vbNewLine & " gruppicoge.budgetitem,"
        sql = sql & vbNewLine & " gruppicoge.Dettagli,"
        sql = sql & vbNewLine & " gruppicoge.IDMacro,"
        sql = sql & StringaData(datainizio) & " As DataInizio,"
        sql = sql & StringaData(datafine) & " As DataFine,"

        sql = sql & vbNewLine & " PartitadoppiaValuta.IdProgetto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.IDContatto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.IdValuta,"

        sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.idsedeamm,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto,"
        sql = sql & vbNewLine & " DataTransazione,"
        sql = sql & vbNewLine & " Description,"
        sql = sql & vbNewLine & " Ref_Nr,"


        sql = sql & vbNewLine & " PartitadoppiaValuta.ImportoDepositi AS ImportoDepositi,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.ImportoPrelievi AS importoprelievi,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.EuroDepositi AS eurodepositi,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.EuroPrelievi AS EuroPrelievi,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.NumeroTransazione "
        sql = sql & vbNewLine & " From PartitadoppiaValuta inner join gruppicoge on gruppicoge.idgruppo = PartitadoppiaValuta.idgruppo"
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " ( "
        ' This range starts the day after DataInizioPrec, so no date is counted in both the
        ' carry-forward and the period.
        sql = sql & vbNewLine & " PartitadoppiaValuta.DataTransazione between " & StringaData(datainizio)
        sql = sql & vbNewLine & " And " & StringaData(datafine)
        sql = sql & vbNewLine & " ) "


        If IsNt(C_Progetto) = False Then
            sql = sql & vbNewLine & " And "
            sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
        End If

        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbNewLine & " And "
            sql = sql & vbNewLine & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & vbNewLine & " And "
            sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede     ' sede competenza
        End If

        If IsNt(MastroInizio) = False And IsNt(MastroFine) = False Then
            sql = sql & vbNewLine & " And "
            sql = sql & vbNewLine & " gruppicoge.budgetitem between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If


        On Error GoTo L0

        ' The view text carries fixed date literals, so the view reflects these parameters until
        ' the next call rebuilds it.
        cn.Execute(sql)

        Exit Sub
L0:
        Resume Next
    End Sub


    ''' <summary>
    ''' Self-joins PartitadoppiaValuta on NumeroTransazione and IdSede so each line is paired with
    ''' every line of the same transaction. A line is kept when it is dated exactly datainizio, its
    ''' partner posts to Id_GruppoApertura() and the line itself does not; it therefore appears once
    ''' for each opening-group line in its transaction. importo and euro are deposits minus
    ''' withdrawals, so 100 in and 30 out gives 70.00.
    ''' </summary>
    Public Sub EstraiValutaAperture(ByRef DataFine As Date, ByRef datainizio As Date)

        On Error Resume Next

        sql = "drop view EstraiValutaAperture"
        cn.Execute(sql)


        sql = " CREATE VIEW [EstraiValutaAperture] AS "
        sql = sql & vbNewLine & " SELECT TOP 100 PERCENT "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idgruppo, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idcontatto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idValuta, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza, "

        sql = sql & vbNewLine & " cast((PartitadoppiaValuta.importoDepositi-"
        sql = sql & vbNewLine & " PartitadoppiaValuta.importoprelievi)  AS decimal(18, 2)) as importo,"
        sql = sql & vbNewLine & " cast((PartitadoppiaValuta.EuroDepositi-"
        sql = sql & vbNewLine & " PartitadoppiaValuta.europrelievi)  AS decimal(18, 2)) as euro,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.NumeroTransazione, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idsede "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " PartitadoppiaValuta"
        sql = sql & vbNewLine & " INNER JOIN PartitadoppiaValuta "
        sql = sql & vbNewLine & " PartitadoppiaValuta_1 ON PartitadoppiaValuta.NumeroTransazione = PartitadoppiaValuta_1.NumeroTransazione "
        sql = sql & vbNewLine & " AND PartitadoppiaValuta.IdSede = PartitadoppiaValuta_1.IdSede "
        sql = sql & vbNewLine & " LEFT OUTER JOIN contatti ON "
        sql = sql & vbNewLine & "   PartitadoppiaValuta_1.idcontatto = contatti.idcontatto "
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " ( PartitadoppiaValuta.datatransazione"
        sql = sql & vbNewLine & " = "
        ' The literal is assembled from the numeric Year, Month and Day without zero padding, so
        ' month 3 day 5 ends in '-3-5'.
        sql = sql & vbNewLine & " CONVERT(DATETIME, '" & Year(datainizio) & "-" & Month(datainizio) & "-" & Day(datainizio) & "', 102)"
        sql = sql & vbNewLine & " And"
        ' Id_GruppoApertura is called twice while building the text, and each result is written in
        ' as a literal.
        sql = sql & vbNewLine & " (PartitadoppiaValuta_1.idgruppo = " & Id_GruppoApertura()
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " And "
        sql = sql & vbNewLine & " (not PartitadoppiaValuta.idgruppo = " & Id_GruppoApertura()
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " )"

        ' Errors from both statements are swallowed by On Error Resume Next; if the create fails
        ' after a successful drop, no EstraiValutaAperture view remains.
        cn.Execute(sql)



    End Sub


    ''' <summary>
    ''' The first SELECT returns every line of account C_Gruppo in the range, with its Euro amounts
    ''' and idGruppoCp 0. The second returns, for the same range, each line of another account that
    ''' shares NumeroTransazione and idsede with some C_Gruppo line, putting that other account in
    ''' the idGruppoCp position and 0 in idgruppo. Column names come from the first SELECT, so the
    ''' twelve columns of both parts must stay in matching order.
    ''' </summary>
    Public Sub EstraiValutaSottoconto(ByRef C_Gruppo As Integer, ByRef DataInizio As Date, ByRef DataFine As Date)

        On Error Resume Next


        sql = "drop view EstraiValutaSottoconto"
        cn.Execute(sql)

        sql = " CREATE VIEW [EstraiValutaSottoconto] AS "
        sql = sql & vbNewLine & " SELECT TOP 100 PERCENT "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idgruppo, "
        sql = sql & vbNewLine & " 0 as idGruppoCp, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idcontatto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idValuta, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.datatransazione, PartitadoppiaValuta.DataReport,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.Description, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.EuroDepositi,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.europrelievi,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.NumeroTransazione, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idsede"
        sql = sql & vbNewLine & " from "
        sql = sql & vbNewLine & " PartitadoppiaValuta"
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " ( PartitadoppiaValuta.datatransazione"
        sql = sql & vbNewLine & " between " & StringaData(DataInizio)
        sql = sql & vbNewLine & " and " & StringaData(DataFine)
        sql = sql & vbNewLine & ") "
        sql = sql & vbNewLine & " And "
        sql = sql & vbNewLine & " ( PartitadoppiaValuta.idgruppo = " & C_Gruppo
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " Union All"
        sql = sql & vbNewLine & " SELECT "
        sql = sql & vbNewLine & " 0 , "
        sql = sql & vbNewLine & " idgruppo, "
        sql = sql & vbNewLine & " IDContatto,"
        sql = sql & vbNewLine & " IdValuta, "
        sql = sql & vbNewLine & " DataTransazione,"
        sql = sql & vbNewLine & " DataReport, "
        sql = sql & vbNewLine & " Description, "
        ' Counter-entry amounts are zeroed so that totals over this view count only the account's
        ' own lines. Identical counter-entry rows are all kept under UNION ALL.
        sql = sql & vbNewLine & " 0, 0,  "
        sql = sql & vbNewLine & " idprogettorendiconto, "
        sql = sql & vbNewLine & " NumeroTransazione,"
        sql = sql & vbNewLine & " idsede"
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " PartitadoppiaValuta AS B"
        sql = sql & vbNewLine & " where "
        ' EXISTS rather than a join yields each counter-entry line once, even when its transaction
        ' holds several C_Gruppo lines.
        sql = sql & vbNewLine & "   (EXISTS"
        sql = sql & vbNewLine & "       (SELECT     A.idgruppo"
        sql = sql & vbNewLine & "       FROM          "
        sql = sql & vbNewLine & "           PartitadoppiaValuta AS A"
        sql = sql & vbNewLine & "           WHERE     "
        sql = sql & vbNewLine & "           A.NumeroTransazione = B.NumeroTransazione "
        sql = sql & vbNewLine & "           AND A.idsede = B.idsede "
        sql = sql & vbNewLine & " AND  "
        sql = sql & vbNewLine & " A.idgruppo = " & C_Gruppo
        sql = sql & vbNewLine & " )) "
        ' This excludes the account's own lines, which the first SELECT already returns.
        sql = sql & vbNewLine & " AND not "
        sql = sql & vbNewLine & " B.idgruppo = " & C_Gruppo
        sql = sql & vbNewLine & " and "
        ' The range is checked on the counter-entry line itself, so a counter-entry dated outside
        ' it is left out even when its C_Gruppo line falls inside.
        sql = sql & vbNewLine & " ( b.datatransazione"
        sql = sql & vbNewLine & " between " & StringaData(DataInizio)
        sql = sql & vbNewLine & " and " & StringaData(DataFine)
        sql = sql & vbNewLine & ") "

        cn.Execute(sql)

    End Sub

    ''' <summary>
    ''' Uses the same self-join and net amounts as EstraiValutaAperture, but keyed on idconto and
    ''' Id_contoApertura(), and over the inclusive range datainizio to DataFine instead of a single
    ''' day. It writes the same view name with idconto in place of idgruppo, so code reading
    ''' EstraiValutaAperture gets the columns of whichever of the two subs ran last.
    ''' </summary>
    Public Sub EstraiValutaApertureBItems(ByRef DataFine As Date, ByRef datainizio As Date)

        On Error Resume Next

        sql = "drop view EstraiValutaAperture"
        cn.Execute(sql)


        sql = " CREATE VIEW [EstraiValutaAperture] AS "
        sql = sql & vbNewLine & " SELECT TOP 100 PERCENT "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idconto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idcontatto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idValuta, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idprogettorendiconto, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idsedecompetenza, "

        sql = sql & vbNewLine & " cast((PartitadoppiaValuta.importoDepositi-"
        sql = sql & vbNewLine & " PartitadoppiaValuta.importoprelievi)  AS decimal(18, 2)) as importo,"
        sql = sql & vbNewLine & " cast((PartitadoppiaValuta.EuroDepositi-"
        sql = sql & vbNewLine & " PartitadoppiaValuta.europrelievi)  AS decimal(18, 2)) as euro,"
        sql = sql & vbNewLine & " PartitadoppiaValuta.NumeroTransazione, "
        sql = sql & vbNewLine & " PartitadoppiaValuta.idsede "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " PartitadoppiaValuta"
        sql = sql & vbNewLine & " INNER JOIN PartitadoppiaValuta "
        sql = sql & vbNewLine & " PartitadoppiaValuta_1 ON PartitadoppiaValuta.NumeroTransazione = PartitadoppiaValuta_1.NumeroTransazione "
        sql = sql & vbNewLine & " AND PartitadoppiaValuta.IdSede = PartitadoppiaValuta_1.IdSede "
        sql = sql & vbNewLine & " LEFT OUTER JOIN contatti ON "
        sql = sql & vbNewLine & "   PartitadoppiaValuta_1.idcontatto = contatti.idcontatto "
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " ( PartitadoppiaValuta.datatransazione"
        sql = sql & vbNewLine & " Between "
        sql = sql & vbNewLine & " CONVERT(DATETIME, '" & Year(datainizio) & "-" & Month(datainizio) & "-" & Day(datainizio) & "', 102)"
        sql = sql & vbNewLine & " And"
        sql = sql & vbNewLine & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"
        sql = sql & vbNewLine & " And"
        ' Id_contoApertura is called twice while building the text; a line qualifies when any
        ' partner in its transaction posts to that account and the line itself does not.
        sql = sql & vbNewLine & " (PartitadoppiaValuta_1.idconto = " & Id_contoApertura()
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " And "
        sql = sql & vbNewLine & " (not PartitadoppiaValuta.idconto = " & Id_contoApertura()
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " )"

        ' As in the other subs, a failed create after the drop leaves no view and raises nothing
        ' to the caller.
        cn.Execute(sql)


    End Sub


End Module
