' Computes the six balance totals shown on this form. For each of three amount pairs
' (ImportoDepositi/ImportoPrelievi, EuroDepositi/Europrelievi, DareRendiconto/AvereRendiconto) it
' runs two SUM queries: one counting from DataTic, written to the label ending in 1, and one
' counting from DataIniz, written to SaldoV, SaldoE or SaldoR. Each query is built in the shared
' sql variable from the same blocks in the same order: source table, joins, the WHERE text from
' F_Filtra, mastro or macro conditions, the area clause, a date range, an optional sede clause and
' a non-null guard. Only the DataIniz queries can also get a NOT EXISTS exclusion. All six reuse
' the single recordset rrcd0 on cn and share one error handler.
Imports ADODB

Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Runs six queries in a fixed order, local first, then euro, then rendiconto, each pair
    ''' DataTic-based first and DataIniz-based second. Between queries only sql, rrcd0 and the three
    ''' accumulators change. Every filter comes from the form's checkboxes and from C_Area,
    ''' C_SedeComp and Escluso, so the blocks inside each query must stay identical across all six
    ''' for the totals to be comparable.
    ''' </summary>
    Private Sub Calcola_totali()
        ' Only the three DataIniz-based labels are reset here. SaldoV1, SaldoE1 and SaldoR1 keep
        ' whatever they showed before until their own query succeeds.
        SaldoV.Text = FormatNumber(0, 2)
        SaldoE.Text = FormatNumber(0, 2)
        SaldoR.Text = FormatNumber(0, 2)
        ' C_DataEsercizio is refreshed on every call, so the default lower bound follows the
        ' current value of F_DataEsercizio.
        C_DataEsercizio = F_DataEsercizio()
        ' One accumulator per amount pair. Each is reused for both queries of its pair and reset
        ' before the second one.
        Dim SaldoLocale As Double, SaldoEuro As Double, DareR As Double
        Dim DataIniz As Date
        Dim DataTic As Date

        ' Both bounds default to the exercise date. DataIniz is the user's start date and DataTic
        ' is the start used by the first query of each pair.
        DataIniz = C_DataEsercizio
        DataTic = C_DataEsercizio
        ' The text box is converted implicitly to Date. This runs before On Error GoTo errori is
        ' set, so a conversion failure here does not reach the errori handler.
        If Not IsNt(DataInizio.Text) Then DataIniz = DataInizio.Text
        ' A start date earlier than the exercise date moves DataTic back to 1 January of
        ' DataIniz's year. For example, if the exercise starts on 1 April and DataInizio is 10
        ' February of the year before, DataTic becomes 1 January of that earlier year.
        If DataIniz < C_DataEsercizio Then
            DataTic = DateSerial(Year(DataIniz), 1, 1)
        End If

        ' With CheckTp checked, both queries of each pair use the same start date, whatever the
        ' date comparison above decided.
        If CheckTp.CheckState = CheckState.Checked Then DataTic = DataIniz
        '*Creazione du un saldo iniziale sugli sldi dare e avere per lavorare visivamente piu' agevolmente
        SaldoLocale = 0
        SaldoEuro = 0
        DareR = 0

        ' First local-currency query. It sums deposits minus withdrawals from DataTic and feeds
        ' SaldoV1. SUM yields a single row, whose value is NULL when no row matches.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(ImportoDepositi-ImportoPrelievi) as LocaleDare "
        sql = sql & vbCrLf & "  from "

        ' CheckBox5 takes precedence over CheckBox6, and the table named by NomeContabilità is the
        ' fallback. Every branch aliases the table as P and joins Contatti as CC, so later clauses
        ' and F_Filtra can refer to P and CC whichever table is chosen.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_loco P" &
                  " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

            Else
                sql = sql & vbCrLf & " " & NomeContabilità & "  P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
            End If
        End If
        ' The conti join (alias C) exists only when Check15 is checked. The C.idmastro conditions
        ' below depend on it. In this branch the Gruppicoge join is added only if one of the three
        ' cost checkboxes is checked.
        If Check15.CheckState = CheckState.Checked Then
            '* se specifiche mastro
            sql = sql & vbCrLf & " " & "LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            '* se no specifica su mastro
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                ' Both branches add the same Gruppicoge join, so whenever Check15 is unchecked
                ' alias G is always available for the G.idmacro conditions.
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        End If
        '* se filtro per area di bilancio
        If Not IsNt(C_Area) Then
            Dim POSI As Integer

            ' Reuses alias C when the conti join was already added; otherwise it joins conti again
            ' as C1. Without this check, the Check15 case would declare alias C twice. The INNER
            ' JOIN drops every row whose account has no AreaBilOng entry.
            POSI = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If POSI <= 0 Then
                sql = sql & vbCrLf & "LEFT JOIN conti AS C1 ON P.Idconto = C1.idconto "
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C1.IdConto = AreaBilOng.IdConto "
            Else
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
            End If
        End If
        ' F_Filtra's text is appended right after the joins. The "where" searches that follow
        ' detect whether it already opened a WHERE clause, so the next condition is prefixed with
        ' "and" instead of "where".
        sql = sql & F_Filtra()
        ' Mastro and macro restrictions apply only when none of CheckCDir, CheckInDir or CheckOH
        ' is checked.
        If CheckCDir.CheckState <> CheckState.Checked And
           CheckInDir.CheckState <> CheckState.Checked And
           CheckOH.CheckState <> CheckState.Checked Then
            ' With CheckP checked, Check15 wins over Check17. The condition goes on C.idmastro
            ' when Check15 is checked and falls back to G.idmacro only if Check17 is checked. If
            ' neither is checked, CheckP adds nothing.
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                ' The test is a plain substring search, so any "where" already in sql, including
                ' text from F_Filtra, counts as an open WHERE.
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro between 2 and 3 )"
            Else
                If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro between 2 and 3 )"
                End If
            End If
            ' CheckE is evaluated independently of CheckP. If both are checked, the two ranges
            ' (2–3 and 1 or 4) are ANDed together on the same column.
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro = 1 OR C.IdMastro = 4 )"
            Else
                If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro = 1 OR G.idmacro =4) "

                End If
            End If
        End If
        ' Appended with a bare AND, so this clause relies on a WHERE already being present in sql
        ' at this point, from F_Filtra or from the mastro or macro conditions.
        If Not IsNt(C_Area) Then
            sql = sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "

        End If

        ' With no end date, the range is open-ended after DataTic and formatted by
        ' MaggioreStringaData. Otherwise it is a BETWEEN from DataTic to DataFine, formatted by
        ' StringaData. Either way this block always opens a WHERE if none exists yet, so the
        ' clauses appended after it can safely start with "and".
        If IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            ' Check2 chooses which date column the range applies to: transaction date when
            ' checked, report date otherwise.
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(DataTic)
            sql = sql & " )"

        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            ' SQL BETWEEN includes both ends, so movements dated exactly on DataTic or DataFine
            ' are counted.
            sql = sql & vbCrLf & " between " & StringaData(DataTic)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
            sql = sql & " )"
        End If

        ' The sede clause applies only with the PN_loco table (CheckBox5), a non-null C_SedeComp
        ' and Escluso True. It keeps rows competent to the sede whose idsedeamm is not 1, plus
        ' rows administered by the sede.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeComp) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
                sql = sql & vbCrLf & "   )"

            End If
        End If


        ' Rows with a null amount in either column are excluded, so that an arithmetic NULL never
        ' enters the sum.
        sql = sql & vbCrLf & "  and not importodepositi is null and not importoprelievi is null"
        ' From here on, any runtime error jumps to errori, which reports it and leaves the
        ' remaining labels untouched.
        On Error GoTo errori
        ' rrcd0 is shared by all six queries. It must be closed before each new Open, because ADO
        ' raises an error when Open is called on a recordset that is already open.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' SUM over zero rows returns NULL, and in that case SaldoLocale keeps its initial 0.
        If Not IsNt(rrcd0.Fields("LocaleDare").Value) Then SaldoLocale = rrcd0.Fields("LocaleDare").Value
        rrcd0.Close()

        ' The DataTic-based local total goes to SaldoV1.
        SaldoV1.Text = FormatNumber(SaldoLocale, 2)


        sql = ""

        ' Second local-currency query. It is the same as the first except that it counts from
        ' DataIniz and may exclude transactions on the accounts returned by Id_contoChiusuraP and
        ' Id_contoChiusuraE. Its result goes to SaldoV.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(ImportoDepositi-ImportoPrelievi) as LocaleDare "
        sql = sql & vbCrLf & "  from "

        ' The table choice must match the first query of the pair, or the two totals would come
        ' from different ledgers.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_loco P" &
                  " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

            Else
                sql = sql & vbCrLf & " " & NomeContabilità & "  P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
            End If
        End If
        If Check15.CheckState = CheckState.Checked Then
            '* se specifiche mastro
            sql = sql & vbCrLf & " " & "LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            '* se no specifica su mastro
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        End If
        '* se filtro per area di bilancio
        If Not IsNt(C_Area) Then
            Dim POSI As Integer

            ' Same alias reuse as in the first query: C when Check15 added conti, otherwise C1.
            POSI = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If POSI <= 0 Then
                sql = sql & vbCrLf & "LEFT JOIN conti AS C1 ON P.Idconto = C1.idconto "
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C1.IdConto = AreaBilOng.IdConto "
            Else
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
            End If
        End If

        ' F_Filtra is called once per query, so each of the six queries gets a fresh copy of its
        ' text.
        sql = sql & F_Filtra()
        If CheckCDir.CheckState <> CheckState.Checked And
           CheckInDir.CheckState <> CheckState.Checked And
           CheckOH.CheckState <> CheckState.Checked Then
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro between 2 and 3 )"
            Else
                If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro between 2 and 3 )"
                End If
            End If
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro = 1 OR C.IdMastro = 4 )"
            Else
                If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro = 1 OR G.idmacro =4) "

                End If
            End If
        End If
        If Not IsNt(C_Area) Then
            sql = sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "

        End If

        ' Same date logic as before, but bounded by DataIniz instead of DataTic. This bound is the
        ' only difference from the first query apart from the exclusion below.
        If IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            ' For example, with DataTic set to 1 January and DataIniz in mid-March, the first
            ' query covers the extra months that this one leaves out.
            sql = sql & vbCrLf & " > " & MaggioreStringaData(DataIniz)
            sql = sql & " )"

        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataIniz)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
            sql = sql & " )"
        End If

        ' Same sede clause as in the first local query.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeComp) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
                sql = sql & vbCrLf & "   )"

            End If
        End If

        ' With Check1 checked, the exclusion below is skipped entirely and every movement in range
        ' is summed.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then '*Movimenti di sola ragioneria

        Else

            ' The exclusion applies only when DataIniz is earlier than the exercise date, and then
            ' either when there is no end date or when DataFine falls in a later calendar year
            ' than DataIniz. For example, DataIniz in year N−1 with DataFine in year N adds it,
            ' while both dates in year N−1 do not.
            If DataIniz < C_DataEsercizio Then
                If Not IsNt(DataFine.Text) Then
                    If Year(DataFine.Text) > Year(DataIniz) Then
                        ' Drops every P row whose transaction, matched on NumeroTransazione and
                        ' idsede in Partitadoppia, has any line on the account returned by
                        ' Id_contoChiusuraP or Id_contoChiusuraE. The whole transaction is
                        ' excluded, not only its lines on those accounts.
                        sql = sql & vbCrLf & " AND " & " " & " " & " " & " (NOT EXISTS"
                        sql = sql & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
                        sql = sql & vbCrLf & "  WHERE"
                        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
                        sql = sql & vbCrLf & " and ("
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                        sql = sql & vbCrLf & "))) "
                    End If
                Else
                    ' With no end date, the range is open-ended, so the exclusion is always
                    ' applied once DataIniz is before the exercise date.
                    sql = sql & vbCrLf & " AND " & " " & " " & " " & " (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = P.idsede)"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & "))) "
                End If
            End If
        End If

        ' Same null guard as the first query. The date block guarantees a WHERE exists, so the
        ' leading "and" is valid.
        sql = sql & vbCrLf & "  and not importodepositi is null and not importoprelievi is null"
        On Error GoTo errori
        ' Reset so that the DataTic total computed above does not carry into this sum.
        SaldoLocale = 0
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' Adding to a zero just set above leaves SaldoLocale equal to the query result, or 0 when
        ' SUM returns NULL.
        If Not IsNt(rrcd0.Fields("LocaleDare").Value) Then SaldoLocale = SaldoLocale + rrcd0.Fields("LocaleDare").Value
        rrcd0.Close()

        ' The DataIniz-based local total goes to SaldoV.
        SaldoV.Text = FormatNumber(SaldoLocale, 2)


        sql = ""
        ' First euro query. It applies the same filters as the first local query to EuroDepositi
        ' and Europrelievi, counting from DataTic, and feeds SaldoE1. SaldoEuro is still 0 here
        ' from its initialisation.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(EuroDepositi-Europrelievi)  as EuroDare "
        sql = sql & vbCrLf & "  from "

        ' Same table selection as in the local queries. CheckBox5 takes precedence over CheckBox6.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_loco P" &
                  " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

            Else
                sql = sql & vbCrLf & " " & NomeContabilità & "  P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
            End If
        End If
        ' Check15 again decides whether alias C exists. The G join follows the same rules as
        ' before.
        If Check15.CheckState = CheckState.Checked Then
            '* se specifiche mastro
            sql = sql & vbCrLf & " " & "LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            '* se no specifica su mastro
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        End If
        '* se filtro per area di bilancio
        If Not IsNt(C_Area) Then
            Dim POSI As Integer

            ' Alias reuse for the AreaBilOng join, identical to the local queries.
            POSI = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If POSI <= 0 Then
                sql = sql & vbCrLf & "LEFT JOIN conti AS C1 ON P.Idconto = C1.idconto "
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C1.IdConto = AreaBilOng.IdConto "
            Else
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
            End If
        End If
        ' F_Filtra text is appended before the mastro and macro conditions, which detect its WHERE
        ' by substring search.
        sql = sql & F_Filtra()
        If CheckCDir.CheckState <> CheckState.Checked And
           CheckInDir.CheckState <> CheckState.Checked And
           CheckOH.CheckState <> CheckState.Checked Then
            ' Same precedence as before: Check15 over Check17 for CheckP, and independently for
            ' CheckE.
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then

                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro between 2 and 3 )"
            Else

                If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then

                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro between 2 and 3 )"
                End If
            End If
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then

                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro = 1 OR C.IdMastro = 4 )"
            Else
                If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro = 1 OR G.idmacro =4) "

                End If
            End If
        End If
        ' Bare AND again. It relies on a WHERE already present from F_Filtra or from the mastro or
        ' macro conditions.
        If Not IsNt(C_Area) Then
            sql = sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "

        End If

        ' DataTic bound for the first euro query, with the same open-ended or BETWEEN choice and
        ' the same Check2 column choice.
        If IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(DataTic)
            sql = sql & " )"

        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataTic)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
            sql = sql & " )"
        End If

        ' Sede restriction, only for PN_loco with C_SedeComp set and Escluso True.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeComp) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
                sql = sql & vbCrLf & "   )"

            End If
        End If


        ' The null guard uses the euro columns, matching the sum expression of this query.
        sql = sql & vbCrLf & "  and not Eurodepositi is null and not Europrelievi is null"
        On Error GoTo errori
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' A NULL SUM, meaning no matching rows, leaves SaldoEuro at 0.
        If Not IsNt(rrcd0.Fields("EuroDare").Value) Then SaldoEuro = rrcd0.Fields("EuroDare").Value
        rrcd0.Close()
        ' The DataTic-based euro total goes to SaldoE1.
        SaldoE1.Text = FormatNumber(SaldoEuro, 2)

        sql = ""
        ' Second euro query. It counts from DataIniz, may apply the closing-account exclusion, and
        ' feeds SaldoE.
        sql = "Select "
        sql = sql & vbCrLf & "  sum(EuroDepositi-Europrelievi)  as EuroDare "
        sql = sql & vbCrLf & "  from "

        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_loco P" &
                  " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

            Else
                sql = sql & vbCrLf & " " & NomeContabilità & "  P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
            End If
        End If
        If Check15.CheckState = CheckState.Checked Then
            '* se specifiche mastro
            sql = sql & vbCrLf & " " & "LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            '* se no specifica su mastro
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        End If
        '* se filtro per area di bilancio
        If Not IsNt(C_Area) Then
            Dim POSI As Integer

            ' Same alias reuse: C when present, otherwise C1.
            POSI = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If POSI <= 0 Then
                sql = sql & vbCrLf & "LEFT JOIN conti AS C1 ON P.Idconto = C1.idconto "
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C1.IdConto = AreaBilOng.IdConto "
            Else
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
            End If
        End If

        ' Fresh F_Filtra text for this query.
        sql = sql & F_Filtra()
        If CheckCDir.CheckState <> CheckState.Checked And
           CheckInDir.CheckState <> CheckState.Checked And
           CheckOH.CheckState <> CheckState.Checked Then
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro between 2 and 3 )"
            Else
                If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro between 2 and 3 )"
                End If
            End If
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro = 1 OR C.IdMastro = 4 )"
            Else
                If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro = 1 OR G.idmacro =4) "

                End If
            End If
        End If
        If Not IsNt(C_Area) Then
            sql = sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "

        End If

        ' Bounded by DataIniz, as in the second local query.
        If IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(DataIniz)
            sql = sql & " )"

        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataIniz)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
            sql = sql & " )"
        End If

        ' Same sede clause.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeComp) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
                sql = sql & vbCrLf & "   )"

            End If
        End If

        ' Check1 skips the exclusion, exactly as in the second local query.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then '*Movimenti di sola ragioneria

        Else

            ' Same date condition for the exclusion: DataIniz before the exercise date, and either
            ' no end date or DataFine in a later year than DataIniz.
            If DataIniz < C_DataEsercizio Then
                If Not IsNt(DataFine.Text) Then
                    If Year(DataFine.Text) > Year(DataIniz) Then
                        ' Excludes entire transactions that have any Partitadoppia line on either
                        ' account returned by Id_contoChiusuraP or Id_contoChiusuraE.
                        sql = sql & vbCrLf & " AND " & " " & " " & " " & " (NOT EXISTS"
                        sql = sql & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
                        sql = sql & vbCrLf & "  WHERE"
                        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
                        sql = sql & vbCrLf & " and ("
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                        sql = sql & vbCrLf & "))) "
                    End If
                Else
                    sql = sql & vbCrLf & " AND " & " " & " " & " " & " (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = P.idsede)"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & "))) "
                End If
            End If
        End If

        ' Null guard on the euro columns. A WHERE is already guaranteed by the date block.
        sql = sql & vbCrLf & "  and not Eurodepositi is null and not Europrelievi is null"
        On Error GoTo errori
        ' Reset so that the SaldoE1 value computed above does not leak into this total.
        SaldoEuro = 0
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If Not IsNt(rrcd0.Fields("EuroDare").Value) Then SaldoEuro = rrcd0.Fields("EuroDare").Value
        rrcd0.Close()

        ' The DataIniz-based euro total goes to SaldoE.
        SaldoE.Text = FormatNumber(SaldoEuro, 2)


        sql = ""

        ' First rendiconto query. It sums DareRendiconto minus AvereRendiconto from DataTic with
        ' the same filters and feeds SaldoR1.
        sql = "Select "

        sql = sql & vbCrLf & "  sum(DareRendiconto-AvereRendiconto) "


        ' The alias RDare is the field name read back after Open.
        sql = sql & " as RDare"
        sql = sql & vbCrLf & "  from "

        ' Table selection identical to the other queries.
        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_loco P" &
                  " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

            Else
                sql = sql & vbCrLf & " " & NomeContabilità & "  P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
            End If
        End If
        ' Check15 again decides whether alias C is joined.
        If Check15.CheckState = CheckState.Checked Then
            '* se specifiche mastro
            sql = sql & vbCrLf & " " & "LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            '* se no specifica su mastro
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        End If
        '* se filtro per area di bilancio
        If Not IsNt(C_Area) Then
            Dim POSI As Integer

            ' Alias reuse for AreaBilOng, as in the other queries.
            POSI = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If POSI <= 0 Then
                sql = sql & vbCrLf & "LEFT JOIN conti AS C1 ON P.Idconto = C1.idconto "
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C1.IdConto = AreaBilOng.IdConto "
            Else
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
            End If
        End If
        ' F_Filtra text, followed by the same mastro and macro conditions.
        sql = sql & F_Filtra()
        If CheckCDir.CheckState <> CheckState.Checked And
           CheckInDir.CheckState <> CheckState.Checked And
           CheckOH.CheckState <> CheckState.Checked Then
            ' Same CheckP and CheckE logic, active only when no cost checkbox is checked.
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro between 2 and 3 )"
            Else
                If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro between 2 and 3 )"
                End If
            End If
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro = 1 OR C.IdMastro = 4 )"
            Else
                If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro = 1 OR G.idmacro =4) "

                End If
            End If
        End If
        ' Bare AND. It relies on an existing WHERE.
        If Not IsNt(C_Area) Then
            sql = sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "

        End If

        ' DataTic bound, as in the other first-of-pair queries.
        If IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(DataTic)
            sql = sql & " )"

        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataTic)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
            sql = sql & " )"
        End If

        ' Sede clause for PN_loco.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeComp) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
                sql = sql & vbCrLf & "   )"

            End If
        End If


        ' Null guard on the rendiconto columns, matching this query's sum.
        sql = sql & vbCrLf & "  and not DareRendiconto is null and not AvereRendiconto is null"
        On Error GoTo errori
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' DareR stays 0 when SUM returns NULL.
        If Not IsNt(rrcd0.Fields("RDare").Value) Then DareR = rrcd0.Fields("RDare").Value
        rrcd0.Close()
        ' The DataTic-based rendiconto total goes to SaldoR1.
        SaldoR1.Text = FormatNumber(DareR, 2)

        sql = ""
        ' Last query. It sums the rendiconto amounts from DataIniz, may apply the exclusion, and
        ' feeds SaldoR.
        sql = "Select "

        sql = sql & vbCrLf & "  sum(DareRendiconto-AvereRendiconto) "


        sql = sql & " as RDare"
        sql = sql & vbCrLf & "  from "

        If CheckBox5.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " PN_loco P" &
                  " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

        Else
            If CheckBox6.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " PN_HQ P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"

            Else
                sql = sql & vbCrLf & " " & NomeContabilità & "  P" &
                    " Left JOIN Contatti CC on CC.idcontatto=p.idcontatto"
            End If
        End If
        If Check15.CheckState = CheckState.Checked Then
            '* se specifiche mastro
            sql = sql & vbCrLf & " " & "LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            '* se no specifica su mastro
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                sql = sql & vbCrLf & " " & "LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        End If
        '* se filtro per area di bilancio
        If Not IsNt(C_Area) Then
            Dim POSI As Integer

            ' Same C or C1 alias choice for the AreaBilOng join.
            POSI = InStr(1, sql, "LEFT JOIN conti AS C ON P.Idconto = C.idconto")
            If POSI <= 0 Then
                sql = sql & vbCrLf & "LEFT JOIN conti AS C1 ON P.Idconto = C1.idconto "
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C1.IdConto = AreaBilOng.IdConto "
            Else
                sql = sql & vbCrLf & "INNER JOIN AreaBilOng ON C.IdConto = AreaBilOng.IdConto "
            End If
        End If
        ' Fresh F_Filtra text for this last query.
        sql = sql & F_Filtra()
        If CheckCDir.CheckState <> CheckState.Checked And
           CheckInDir.CheckState <> CheckState.Checked And
           CheckOH.CheckState <> CheckState.Checked Then
            If CheckP.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro between 2 and 3 )"
            Else
                If CheckP.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro between 2 and 3 )"
                End If
            End If
            If CheckE.CheckState = CheckState.Checked And Check15.CheckState = CheckState.Checked Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " (C.idmastro = 1 OR C.IdMastro = 4 )"
            Else
                If CheckE.CheckState = CheckState.Checked And Check17.CheckState = CheckState.Checked Then
                    If InStr(1, sql, "where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " (G.idmacro = 1 OR G.idmacro =4) "

                End If
            End If
        End If
        If Not IsNt(C_Area) Then
            sql = sql & vbCrLf & "AND ( AreaBilOng.IdAreaBil = " & C_Area & ") "

        End If

        ' Bounded by DataIniz, as in the other second-of-pair queries.
        If IsNt(DataFine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " > " & MaggioreStringaData(DataIniz)
            sql = sql & " )"

        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " P.datatransazione "
            Else
                sql = sql & vbCrLf & " P.DataReport "
            End If
            sql = sql & vbCrLf & " between " & StringaData(DataIniz)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
            sql = sql & " )"
        End If

        ' Sede clause, as in the other five queries.
        If CheckBox5.CheckState = CheckState.Checked Then
            If Not IsNt(C_SedeComp) And Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & C_SedeComp & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & C_SedeComp & ")"
                sql = sql & vbCrLf & "   )"

            End If
        End If

        ' Check1 skips the exclusion in this query too.
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then '*Movimenti di sola ragioneria

        Else

            ' Same date condition for adding the exclusion.
            If DataIniz < C_DataEsercizio Then
                If Not IsNt(DataFine.Text) Then
                    If Year(DataFine.Text) > Year(DataIniz) Then
                        ' Same whole-transaction exclusion on the accounts from Id_contoChiusuraP
                        ' and Id_contoChiusuraE.
                        sql = sql & vbCrLf & " AND " & " " & " " & " " & " (NOT EXISTS"
                        sql = sql & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
                        sql = sql & vbCrLf & "  WHERE"
                        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
                        sql = sql & vbCrLf & " and ("
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                        sql = sql & vbCrLf & "))) "
                    End If
                Else
                    sql = sql & vbCrLf & " AND " & " " & " " & " " & " (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = P.idsede)"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & "))) "
                End If
            End If
        End If

        ' Null guard on the rendiconto columns.
        sql = sql & vbCrLf & "  and not DareRendiconto is null and not AvereRendiconto is null"
        On Error GoTo errori
        ' Reset so that SaldoR1's value is not reused.
        DareR = 0
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' The field is read as "Rdare" while the alias is "RDare". ADO resolves field names
        ' without regard to case, so this matches.
        If Not IsNt(rrcd0.Fields("Rdare").Value) Then DareR = rrcd0.Fields("Rdare").Value
        rrcd0.Close()

        ' The DataIniz-based rendiconto total goes to SaldoR.
        SaldoR.Text = FormatNumber(DareR, 2)
        ' Leaves the method before falling into the handler on the success path.
        Exit Sub
errori:
        ' Reports the error text. The labels not yet reached keep their reset zero or their
        ' previous value.
        MsgBox(Err.Description)
        ' Passes the failing sql text to SalvaInTxtComando, so the exact statement that failed can
        ' be examined.
        SalvaInTxtComando(sql)
        ' Closes rrcd0 only if the error left it open, so that the next call can Open it again
        ' without an "already open" error.
        If rrcd0.State = ObjectStateEnum.adStateOpen Then rrcd0.Close()
        Exit Sub

    End Sub
End Class
