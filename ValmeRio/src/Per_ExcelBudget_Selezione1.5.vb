' Builds part of a SQL SELECT list that sets budget-table sums beside ledger balances for one
' interim period, and returns the text for a caller to splice into a larger statement.
' F_EstraiInterimR chooses a branch from N_Interim, or from the IsNt test on it, and appends
' everything to one string. It first writes a budget sum over the period columns that come before
' N_Interim and a CASE expression around a correlated ledger subquery, then writes the same pair
' for period N_Interim alone. The columns are named budget_ or expenses_, with prefix 1_ or 2_ and
' suffix (k + 1) \ 2. Date bounds come from DateArray and the date column from Option5, while the
' column family, the ledger table and the excluded accounts come from Id_Valuta, NomeContabilità
' and the three Id_conto functions, none of which are parameters. The fragment is only valid
' inside a query whose FROM lists the budget table as NomeTabellaBudget and whose GROUP BY
' includes its IDConto.
Partial Module Per_ExcelBudget_Selezione1
    ''' <summary>
    ''' Returns four SELECT-list columns for interim period N_Interim as one SQL fragment, with no
    ''' leading or trailing comma. In order, the columns are: the budget total of the periods before
    ''' N_Interim; the ledger balance for those periods; the budget of period N_Interim; and the
    ''' ledger balance of that period alone. Adding the second and fourth columns gives the balance
    ''' from the start through period N_Interim. DateArray must have at least 18 elements, because
    ''' index 17 is read in every branch as the lower bound of the first range. Index k - 1 is the
    ''' upper bound of period k. None of the ByRef arguments is assigned here, so the caller's
    ''' values come back unchanged.
    ''' </summary>
    Public Function F_EstraiInterimR(ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef NomeTabellaBudget As String, ByRef Option5 As Boolean) As String

        ' Stringa collects the fragment piece by piece. Every branch only appends to it, so the
        ' order of the assignments is the order of the SQL text. Moving one line moves its piece
        ' of SQL to another place in the statement.
        Dim Stringa As String
        ' gg1 holds the lower date bound of the subquery being built. Each subquery assigns it
        ' just before use, so no subquery reads a bound left over from the one before.
        Dim gg1 As Date

        ' Gives the function result a value before any branch runs. The assignment at the end
        ' overwrites it on every normal return, so the returned text is always whatever Stringa
        ' holds at that point.
        F_EstraiInterimR = ""
        ' Starting from "" rather than the String default of Nothing means that an N_Interim
        ' matching no branch returns an empty string. A caller that reads Length or calls string
        ' methods on the result therefore never receives Nothing.
        Stringa = ""

        ' When IsNt(N_Interim) is True, the output is exactly what Case 1 produces. Any change to
        ' one block must be copied to the other.
        If IsNt(N_Interim) = True Then
            ' Two literal zeros stand in for the earlier-periods columns, because period 1 has
            ' nothing before it. This keeps the column count at four for every N_Interim, so the
            ' columns after them stay in the same positions.
            Stringa = Stringa & " 0,"
            ' This zero sits where Cases 2 to 12 put a CASE expression over a decimal(18, 2) sum,
            ' but here it is an integer literal. Code that reads the result by position finds a
            ' value in the same place, while code that checks the column's type sees an integer
            ' for period 1.
            Stringa = Stringa & " 0,"
            ' Id_Valuta equal to 1001, or IsNt(Id_Valuta) True, selects the budget_ columns. Any
            ' other value reads the expenses_ columns with the same suffixes. VB's Or evaluates
            ' both operands every time, so the comparison with 1001 runs even when the IsNt test
            ' is what makes the condition true.
            If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                ' Under the naming the later cases use, period 1 has prefix 1_ and suffix (1 + 1)
                ' \ 2 = 1, so budget_1_1 is the period 1 column. No alias follows in this branch,
                ' so the budget column has no name in the result and must be read by position.
                Stringa = Stringa & " sum(budget_1_1),"
            Else
                ' The alias gives the expenses sum the same column name that the budget branch
                ' produces.
                Stringa = Stringa & " sum(expenses_1_1) as budget_1_1, "
            End If
            ' Every appended piece starts with a space so that keywords and names stay separate
            ' tokens. Dropping one would join, for example, "and" to the identifier that follows
            ' it.
            Stringa = Stringa & " CASE WHEN "
            ' The parenthesis turns the SELECT into a scalar subquery. An aggregate with no GROUP
            ' BY returns exactly one row even when no row matches, so the subquery yields a single
            ' value, a number or NULL, and cannot fail for returning several rows.
            Stringa = Stringa & "("
            ' The difference is summed first and cast once, so rounding to two decimals applies to
            ' the total, not to each row. decimal(18, 2) holds 16 digits before the point. A total
            ' beyond that raises an arithmetic overflow and fails the whole query.
            Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            ' NomeContabilità is neither a parameter nor a local, so the ledger table name is read
            ' from outside this function. It is pasted in as raw text with no brackets or quotes
            ' added, so it must already be a name the server accepts exactly as written.
            Stringa = Stringa & " FROM " & NomeContabilità & " "
            ' Inside this subquery, NomeContabilità is the subquery's own FROM table, while
            ' NomeTabellaBudget.IDConto is taken from the current row of the outer query. The
            ' outer FROM must therefore list the budget table under exactly the name passed in
            ' NomeTabellaBudget. Because these subqueries stand beside sum(...) columns,
            ' NomeTabellaBudget.IDConto must also appear in the outer GROUP BY, or standard SQL
            ' rejects the statement.
            Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
            ' This and joins the account match to the date test. The If below writes the date
            ' column name, and then come BETWEEN and its two bounds. These three pieces together
            ' form one condition.
            Stringa = Stringa & " and "
            ' Rebuilding the date from Year, Month and Day drops any time of day, so the lower
            ' bound is midnight and rows from earlier that day still fall inside. The upper bound
            ' from DateArray is passed unchanged, so any time part it carries stays in the
            ' comparison.
            gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
            ' All eight subqueries of one call test the same Option5, so the four columns always
            ' filter on the same date column. DataReport and datatransazione are not mixed within
            ' one result.
            If Option5 = True Then
                ' DataReport carries no table prefix. SQL resolves an unqualified column first
                ' against the subquery's own FROM table and only then against the outer query, so
                ' the column found depends on which tables contain a DataReport column.
                Stringa = Stringa & " DataReport "
            Else
                Stringa = Stringa & " datatransazione "
            End If
            ' StringaData's result is inserted with no quotes or conversion added here, so it must
            ' already be a complete SQL date literal that compares correctly with DataReport and
            ' datatransazione.
            Stringa = Stringa & "  between " & StringaData(gg1)
            ' If DateArray(17) lies after DateArray(0), BETWEEN matches no row. The sum is then
            ' NULL and the CASE reports 0 without any error, so bounds given in the wrong order
            ' show up only as zero balances.
            Stringa = Stringa & " and " & StringaData(DateArray(0))
            ' This excludes every row whose transaction has a line on any of the three accounts
            ' below, not only the lines posted to those accounts. B can be the same row as the
            ' outer one, so a row posted directly to one of these accounts also excludes itself.
            Stringa = Stringa & " and (NOT EXISTS"
            ' EXISTS only checks whether B has a row. The selected idconto is never read.
            Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            ' B's WHERE holds three conditions joined by and: the same transaction number, the
            ' same idsede, and a match on one of the three accounts. B counts as a match only when
            ' all three hold.
            Stringa = Stringa & "  WHERE"
            ' B.NumeroTransazione is compared with the row of the enclosing ledger subquery, which
            ' is why the inner copy of the table is aliased B. Without the alias, both names would
            ' resolve to the inner table and the test would compare each row with itself.
            Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            ' A transaction is matched on NumeroTransazione and idsede together. The same number
            ' under a different idsede counts as a separate transaction and does not cause this
            ' row to be excluded.
            Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
            ' The parenthesis groups the three account tests. SQL gives AND priority over OR, so
            ' without it the NumeroTransazione and idsede matches would bind only to the first
            ' account test. A row on the second or third account, from any transaction, would then
            ' satisfy EXISTS for every ledger row.
            Stringa = Stringa & " and ("
            ' The account ids are concatenated as returned, so each function must yield text that
            ' is valid as a value in SQL. All three are called again for every subquery: in Case 2
            ' and later, that is four times each per call of this function.
            Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
            ' Each or has no trailing space, while the piece after it starts with one, so or and
            ' b.idconto stay separate words in the SQL.
            Stringa = Stringa & " or"
            Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
            Stringa = Stringa & " or"
            ' The lowercase b in b.idconto has to name the alias B. That holds where the server
            ' compares identifiers without regard to case, as it does under a case-insensitive
            ' collation.
            Stringa = Stringa & " b.idconto = " & Id_contoApertura()
            ' Closes, in order, the OR group, the NOT EXISTS subquery and the parenthesis opened
            ' before NOT EXISTS. The single parenthesis that follows closes the scalar subquery
            ' opened before SELECT. Adding a condition inside means counting these again.
            Stringa = Stringa & " )))  "
            ' After this parenthesis the text reads CASE WHEN followed by the bracketed subquery,
            ' so the IS NULL written next applies to that subquery's single value.
            Stringa = Stringa & " )"

            ' A SUM over no matching rows returns NULL, not 0, and the CASE turns that NULL into
            ' 0. The subquery after ELSE must stay identical to the one tested above, including
            ' dates, date column and exclusions. If only one of them is edited, the NULL test and
            ' the value shown describe different sets of rows.
            Stringa = Stringa & " IS NULL THEN 0 ELSE"
            ' Opens the second copy of the scalar subquery, the one whose value the CASE returns
            ' when the first copy is not NULL. It is built line for line like the first copy.
            Stringa = Stringa & "("
            ' Both copies carry the same cast, so the ELSE value is decimal(18, 2). SQL Server
            ' gives a CASE the type of highest precedence among its results, so the literal 0 in
            ' THEN is also returned as a decimal.
            Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            Stringa = Stringa & " FROM " & NomeContabilità & " "
            ' The only link to the budget row is IDConto. No idsede or other budget column limits
            ' the ledger rows, so the balance spans every idsede for the account.
            Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
            Stringa = Stringa & " and "
            ' Recomputed from the same DateArray(17), so gg1 equals the bound the WHEN copy used,
            ' and both copies start on the same day.
            gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
            If Option5 = True Then
                Stringa = Stringa & " DataReport "
            Else
                Stringa = Stringa & " datatransazione "
            End If
            Stringa = Stringa & "  between " & StringaData(gg1)
            ' StringaData is called again for DateArray(0) instead of reusing the earlier text.
            ' Its result for one date must be the same on both calls, or the two copies would
            ' cover different days.
            Stringa = Stringa & " and " & StringaData(DateArray(0))
            Stringa = Stringa & " and (NOT EXISTS"
            Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            Stringa = Stringa & "  WHERE"
            Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
            Stringa = Stringa & " and ("
            Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
            Stringa = Stringa & " or"
            Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
            Stringa = Stringa & " or"
            Stringa = Stringa & " b.idconto = " & Id_contoApertura()
            Stringa = Stringa & " )))  "
            Stringa = Stringa & " )"

            ' END closes the CASE. No alias follows, so this fourth column has no name and the
            ' caller must read it by position.
            Stringa = Stringa & " END "
        Else
            ' Only values 1 to 12 are handled and there is no Case Else. Any other value, such as
            ' 0, 13 or a negative number, leaves Stringa empty and the caller receives no columns.
            Select Case N_Interim
                ' Period 1 has no earlier periods, so the range ends on DateArray(0), the last day
                ' of period 1, and starts at DateArray(17).
                Case 1
                    ' Starting Case 1 with two zero columns gives it the same four-column shape as
                    ' Cases 2 to 12, where these positions hold the earlier-periods sum and its
                    ' CASE. A caller can therefore read positions the same way for every N_Interim
                    ' from 1 to 12.
                    Stringa = Stringa & " 0,"
                    Stringa = Stringa & " 0,"
                    ' Id_Valuta is not a parameter, so this test reads a value held outside the
                    ' function. Every budget sum tests it again. The budget and expenses forms of
                    ' each column use the same prefix and suffix, so either family lines up period
                    ' for period.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1),"
                    Else
                        Stringa = Stringa & " sum(expenses_1_1) as budget_1_1, "
                    End If
                    ' This CASE is the period 1 ledger balance and the only ledger column Case 1
                    ' builds. The earlier-periods ledger position holds the second zero above.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    ' Each row adds DareRendiconto minus AvereRendiconto. For example, a row with
                    ' 150 and 0 and a row with 0 and 40 give 150 + (0 - 40) = 110. A row where
                    ' either column is NULL yields a NULL difference, and SUM skips that row.
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    ' The subquery depends only on the IDConto of the outer group. When one
                    ' account has several budget rows, sum(...) adds them, while this balance is
                    ' worked out once for the account rather than once per budget row.
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Both period 1 subqueries start at DateArray(17) rather than at a day-after
                    ' bound, because there is no earlier period whose last day has to be kept out.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' BETWEEN includes its upper end, so a row dated on DateArray(0) belongs to
                    ' period 1. Case 2 keeps that same day out of period 2 by starting its range
                    ' one day later.
                    Stringa = Stringa & " and " & StringaData(DateArray(0))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    ' Case 1 builds two subqueries, so each of the three account functions runs
                    ' twice per call here. Cases 2 to 12 build four subqueries and run each
                    ' function four times.
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' The NULL test gives 0 both when the account has no ledger rows in the range
                    ' and when every row in the range belongs to a transaction excluded by NOT
                    ' EXISTS. The column cannot tell these two cases apart.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    ' Casting once after summing affects rounding. If each of three rows held
                    ' 0.005, the sum 0.015 becomes 0.02, whereas casting each row first would give
                    ' 0.01 three times, that is 0.03.
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same bound as the WHEN copy, so the NULL test and the value returned
                    ' describe the same days.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(0))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 1 ends without a trailing comma. The caller supplies any separator
                    ' before a column it adds after this fragment.
                    Stringa = Stringa & " END "
                ' From Case 2 on, each case emits two pairs. The first is an earlier-periods
                ' budget sum with its ledger CASE, and the second is the budget sum and ledger
                ' CASE for period N_Interim itself. A single comma joins the two pairs.
                Case 2
                    'budget e expenses
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' With N_Interim = 2, the earlier-periods budget is period 1 alone, so
                        ' this sum has a single column.
                        Stringa = Stringa & " sum(budget_1_1"
                    Else
                        ' The expenses sum is left open, as the budget one is, so both branches
                        ' share the closing text and alias on the next line.
                        Stringa = Stringa & " sum(expenses_1_1 "
                    End If
                    ' The closing parenthesis and the alias are shared by both branches. The
                    ' column is named budget_1_1 whether budget or expenses figures were summed.
                    Stringa = Stringa & " ) as budget_1_1,"

                    ' This CASE is the earlier-periods balance. For N_Interim = 2 it covers
                    ' DateArray(17) to DateArray(0), the same days as Case 1's period 1 balance,
                    ' so the two agree for the same account.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Every case starts its earlier-periods range at DateArray(17). These balances
                    ' therefore accumulate from one fixed day, whatever N_Interim is.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The literal index 0 equals N_Interim - 2 here. With N_Interim = 2, the
                    ' earlier-periods range runs from DateArray(17) to DateArray(0), which covers
                    ' period 1 only.
                    Stringa = Stringa & " and " & StringaData(DateArray(0))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' An account whose ledger rows all fall in period 2 shows 0 here, and the
                    ' current-period column below carries its whole balance.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies of the earlier-periods subquery end on the same literal index,
                    ' DateArray(0), so the NULL test and the value cover the same days.
                    Stringa = Stringa & " and " & StringaData(DateArray(0))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' END closes the first CASE. The separator on the following line starts the
                    ' second pair.
                    Stringa = Stringa & " END "

                    ' Separates the earlier-periods pair of columns from the current-period pair.
                    ' The fragment as a whole still ends without a comma.
                    Stringa = Stringa & " ,"

                    ' This test reads Id_Valuta again, now for the current-period sum. Both sums
                    ' in one case pass through the same test, so they come from the same family of
                    ' columns as long as Id_Valuta keeps its value during the call.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period k's figures are in the column with prefix 1_ when k is odd and 2_
                        ' when k is even, and suffix (k + 1) \ 2. For period 2 that gives 2 and (2
                        ' + 1) \ 2 = 1, so _2_1. For period 7 it gives 1 and 4, so _1_4.
                        Stringa = Stringa & " sum(budget_2_1),"
                    Else
                        ' Aliasing the expenses sum as budget_2_1 names it after the period 2
                        ' budget column, in the same way Case 1 names its expenses sum budget_1_1.
                        Stringa = Stringa & " sum(expenses_2_1) as budget_2_1, "
                    End If

                    ' This CASE is the ledger balance of period 2 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' DateSerial with Day + 1 gives the day after the last day of the previous
                    ' period. DateSerial carries an overflowing day into the next month and year,
                    ' so day 31 + 1 becomes day 1 of the following month. BETWEEN includes both of
                    ' its ends. Starting one day later therefore keeps the boundary day out of
                    ' this period's column, since it is already counted in the earlier-periods
                    ' column. Without the + 1, entries on DateArray(N_Interim - 2) would appear in
                    ' both columns.
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    ' Worked trace for N_Interim = 2: gg1 is DateArray(0) plus one day. If
                    ' DateArray(0) is day 30 of a 30-day month, DateSerial gives day 1 of the next
                    ' month, and the range runs from there to DateArray(1).
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Period 2 ends on DateArray(N_Interim - 1) = DateArray(1). Its range is the
                    ' day after DateArray(0) through DateArray(1).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' If every period 2 ledger row belongs to an excluded transaction, the sum is
                    ' still NULL and this column shows 0.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same inputs as the WHEN copy's gg1, so both copies start on the day after
                    ' DateArray(0).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods column ends on DateArray(0) and this one starts the next
                    ' day. Together they cover DateArray(17) through DateArray(1), with no day
                    ' counted twice and none skipped, as long as DateArray(17), DateArray(0) and
                    ' DateArray(1) come in that order.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 2 ends here with four columns: the aliased earlier-periods sum, its
                    ' CASE, the period 2 sum and its CASE.
                    Stringa = Stringa & " END "
                ' Cases 3 to 12 share one layout for period k. The earlier-periods sum lists k - 1
                ' columns and its CASE ends on DateArray(k - 2). The current sum reads period k's
                ' column, and its CASE runs from the day after DateArray(k - 2) to DateArray(k -
                ' 1). A change to that layout has to be made in every case.
                Case 3
                    'budget e expenses
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' sum(a + b) adds the columns row by row before summing. If either column
                        ' is NULL in a row, that row contributes nothing at all, whereas sum(a) +
                        ' sum(b) would still count the non-NULL one. The same applies to every
                        ' longer sum in the cases below.
                        Stringa = Stringa & " sum(budget_1_1 "
                        ' budget_2_1 is period 2 under the prefix and suffix rule. With
                        ' budget_1_1, this sum covers periods 1 and 2, exactly the periods before
                        ' period 3.
                        Stringa = Stringa & " + budget_2_1 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        ' The expenses list must name the same periods as the budget list, column
                        ' for column, or the two branches would total different periods.
                        Stringa = Stringa & " + expenses_2_1 "
                    End If
                    ' From Case 3 on, no sum carries an alias. In both branches, these columns are
                    ' identified only by their position.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The lower bound stays at DateArray(17) even though two periods are covered,
                    ' because this column accumulates from the first period rather than starting
                    ' at period 2.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 2 = 1. Periods 1 and 2 together end on DateArray(1), so the
                    ' earlier-periods balance runs from DateArray(17) to DateArray(1).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' When periods 1 and 2 hold no ledger rows for the account, or only excluded
                    ' ones, this column reads 0.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 2 is 1 here too, so both copies of this subquery end on
                    ' DateArray(1).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    ' This separator is ", " where Case 2 writes " ,". SQL ignores where the space
                    ' falls, so both produce the same statement.
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 3 is odd, so it uses prefix 1_ and suffix (3 + 1) \ 2 = 2, giving
                        ' budget_1_2. Case 4 adds this column to its earlier-periods total.
                        Stringa = Stringa & " sum(budget_1_2),"
                    Else
                        ' The trailing space after the comma adds nothing, since the CASE text
                        ' that follows starts with its own space.
                        Stringa = Stringa & " sum(expenses_1_2), "
                    End If

                    ' This CASE is the ledger balance of period 3 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 3 runs from the day after DateArray(1) through DateArray(2). This
                    ' boundary matches the upper end of the earlier-periods range above, with no
                    ' overlap.
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Worked trace: N_Interim - 1 = 2, so period 3 ends on DateArray(2). Case 4
                    ' uses the same bound as the end of its earlier-periods range.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(1).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 3 ends here with four columns, and neither of its budget sums has a
                    ' column name.
                    Stringa = Stringa & " END "
                ' With N_Interim = 4, the date bounds read are DateArray(17), DateArray(2) and
                ' DateArray(3). The budget columns read run from budget_1_1 to budget_2_2, or the
                ' matching expenses columns.
                Case 4
                    ' The earlier periods are 1 to 3, held in budget_1_1, budget_2_1 and
                    ' budget_1_2. Each case repeats the previous case's list and adds the column
                    ' of the period just before N_Interim.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                    End If
                    ' The closing parenthesis ends the sum that opened with budget_1_1 or
                    ' expenses_1_1. The comma then separates it from the CASE that follows.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods range spans three periods in one BETWEEN, from
                    ' DateArray(17) to DateArray(2). This balance is not built from per-period
                    ' pieces, so it does not depend on DateArray(0) or DateArray(1).
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 2 = 2, so the earlier-periods balance ends on DateArray(2), the
                    ' last day of period 3.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' An account whose ledger rows all fall after DateArray(2) shows 0 here, and
                    ' its period 4 balance appears in the fourth column.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(2), the last day of period 3.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 4 is even, so it uses prefix 2_ and suffix (4 + 1) \ 2 = 2,
                        ' giving budget_2_2.
                        Stringa = Stringa & " sum(budget_2_2),"
                    Else
                        Stringa = Stringa & " sum(expenses_2_2), "
                    End If
                    ' This CASE is the ledger balance of period 4 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 4 starts the day after DateArray(2) and ends on DateArray(3).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 3, so period 4 ends on DateArray(3).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(2).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    ' This line has one space before between where the other lines have two. The
                    ' difference does not change the SQL.
                    Stringa = Stringa & " between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 4 ends here. Its current-period range, from the day after DateArray(2)
                    ' through DateArray(3), continues the earlier-periods range, so together they
                    ' reach from DateArray(17) to DateArray(3).
                    Stringa = Stringa & " END "
                ' With N_Interim = 5, the bounds read are DateArray(17), DateArray(3) and
                ' DateArray(4). The budget columns read run from _1_1 to _1_3.
                Case 5
                    ' The earlier periods are 1 to 4. budget_2_2 joins the list as the period 4
                    ' column shown alone in Case 4.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                    End If
                    ' Worked number: a budget row holding 100, 120, 90 and 110 in the four listed
                    ' columns contributes 420 to this earlier-periods sum.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods range still starts at DateArray(17), so it spans periods
                    ' 1 to 4 in one BETWEEN.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance runs from DateArray(17) through DateArray(3),
                    ' the end of period 4.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(3), the last day of period 4.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' END closes the earlier-periods CASE for periods 1 to 4. The comma that
                    ' follows opens the period 5 pair.
                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 5 is odd, so it uses prefix 1_ and suffix (5 + 1) \ 2 = 3, giving
                        ' budget_1_3.
                        Stringa = Stringa & " sum(budget_1_3),"
                    Else
                        Stringa = Stringa & " sum(expenses_1_3), "
                    End If
                    ' This CASE is the ledger balance of period 5 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 5 starts the day after DateArray(3) and ends on DateArray(4).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 4, so period 5 ends on DateArray(4).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(3).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 5 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(4).
                    Stringa = Stringa & " END "
                ' With N_Interim = 6, the bounds read are DateArray(17), DateArray(4) and
                ' DateArray(5). The budget columns read run from _1_1 to _2_3.
                Case 6
                    ' The earlier periods are 1 to 5, so five columns are added, ending with
                    ' budget_1_3.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                    End If
                    ' Closes the five-column sum. Listing budget_2_3 here as well would put period
                    ' 6 into the earlier-periods total while the third column also reports it, so
                    ' that period would appear twice.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' DateSerial on DateArray(17)'s own day keeps the start at midnight of that
                    ' day. Only the current-period bounds add one day.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    ' Only one space comes before between here; the extra space elsewhere makes no
                    ' difference to the SQL.
                    Stringa = Stringa & " between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(4), the last day of period 5.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(4), the last day of period 5.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 6 is even, so it uses prefix 2_ and suffix (6 + 1) \ 2 = 3,
                        ' giving budget_2_3.
                        Stringa = Stringa & " sum(budget_2_3),"
                    Else
                        Stringa = Stringa & " sum(expenses_2_3), "
                    End If
                    ' This CASE is the ledger balance of period 6 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 6 starts the day after DateArray(4) and ends on DateArray(5).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 5, so period 6 ends on DateArray(5).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(4). If DateArray(4) is
                    ' day 28 of a 28-day February, DateSerial turns day 29 into day 1 of March.
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 6 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(5).
                    Stringa = Stringa & " END "
                ' With N_Interim = 7, the bounds read are DateArray(17), DateArray(5) and
                ' DateArray(6). The budget columns read run from _1_1 to _1_4.
                Case 7
                    ' The earlier periods are 1 to 6, covering the three pairs _1_1/_2_1,
                    ' _1_2/_2_2 and _1_3/_2_3.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                        Stringa = Stringa & " + budget_2_3 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                        Stringa = Stringa & " + expenses_2_3 "
                    End If
                    ' Closes the six-column sum of periods 1 to 6, three complete pairs.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods balance for period 7 starts at the same DateArray(17) as
                    ' every other case, so its value grows from case to case as the upper bound
                    ' moves later.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(5), the last day of period 6.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(5), the last day of period 6.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 7 is odd, so it uses prefix 1_ and suffix (7 + 1) \ 2 = 4, giving
                        ' budget_1_4.
                        Stringa = Stringa & " sum(budget_1_4),"
                    Else
                        Stringa = Stringa & " sum(expenses_1_4), "
                    End If
                    ' This CASE is the ledger balance of period 7 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 7 starts the day after DateArray(5) and ends on DateArray(6).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 6, so period 7 ends on DateArray(6).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(5). If DateArray(5) is
                    ' the last day of month 12, DateSerial carries into month 1 of the next year,
                    ' so the range crosses the year boundary with no extra code.
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 7 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(6).
                    Stringa = Stringa & " END "
                ' With N_Interim = 8, the bounds read are DateArray(17), DateArray(6) and
                ' DateArray(7). The budget columns read run from _1_1 to _2_4.
                Case 8
                    ' The earlier periods are 1 to 7, so seven columns are added, ending with
                    ' budget_1_4.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                        Stringa = Stringa & " + budget_2_3 "
                        Stringa = Stringa & " + budget_1_4 "
                    Else
                        ' Only one family's names reach the SQL. The budget table therefore needs
                        ' the expenses columns only for calls that take this branch, and the
                        ' budget columns only for calls that take the other.
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                        Stringa = Stringa & " + expenses_2_3 "
                        Stringa = Stringa & " + expenses_1_4 "
                    End If
                    ' Closes the seven-column sum of periods 1 to 7.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The start bound is rebuilt from DateArray(17) for each subquery, so every
                    ' case and every copy share the same first day.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(6), the last day of period 7.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(6), the last day of period 7.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 8 is even, so it uses prefix 2_ and suffix (8 + 1) \ 2 = 4,
                        ' giving budget_2_4.
                        Stringa = Stringa & " sum(budget_2_4),"
                    Else
                        Stringa = Stringa & " sum(expenses_2_4), "
                    End If
                    ' This CASE is the ledger balance of period 8 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 8 starts the day after DateArray(6) and ends on DateArray(7).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 7, so period 8 ends on DateArray(7).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(6).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 8 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(7).
                    Stringa = Stringa & " END "
                ' With N_Interim = 9, the bounds read are DateArray(17), DateArray(7) and
                ' DateArray(8). The budget columns read run from _1_1 to _1_5.
                Case 9
                    ' The earlier periods are 1 to 8, covering four complete _1_/_2_ pairs up to
                    ' suffix 4.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                        Stringa = Stringa & " + budget_2_3 "
                        Stringa = Stringa & " + budget_1_4 "
                        Stringa = Stringa & " + budget_2_4 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                        Stringa = Stringa & " + expenses_2_3 "
                        Stringa = Stringa & " + expenses_1_4 "
                        Stringa = Stringa & " + expenses_2_4 "
                    End If
                    ' Closes the eight-column sum. A budget row holding 10 in each of the eight
                    ' columns contributes 80 to it.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods range covers periods 1 to 8 in one BETWEEN starting at
                    ' DateArray(17).
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(7), the last day of period 8.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' When periods 1 to 8 hold no counted ledger rows for the account, this column
                    ' reads 0.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(7), the last day of period 8.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 9 is odd, so it uses prefix 1_ and suffix (9 + 1) \ 2 = 5, giving
                        ' budget_1_5.
                        Stringa = Stringa & " sum(budget_1_5),"
                    Else
                        Stringa = Stringa & " sum(expenses_1_5), "
                    End If
                    ' This CASE is the ledger balance of period 9 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 9 starts the day after DateArray(7) and ends on DateArray(8).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 8, so period 9 ends on DateArray(8).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(7).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 9 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(8).
                    Stringa = Stringa & " END "
                ' With N_Interim = 10, the bounds read are DateArray(17), DateArray(8) and
                ' DateArray(9). The budget columns read run from _1_1 to _2_5.
                Case 10
                    ' The earlier periods are 1 to 9, so nine columns are added, ending with
                    ' budget_1_5.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                        Stringa = Stringa & " + budget_2_3 "
                        Stringa = Stringa & " + budget_1_4 "
                        Stringa = Stringa & " + budget_2_4 "
                        Stringa = Stringa & " + budget_1_5 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                        Stringa = Stringa & " + expenses_2_3 "
                        Stringa = Stringa & " + expenses_1_4 "
                        Stringa = Stringa & " + expenses_2_4 "
                        Stringa = Stringa & " + expenses_1_5 "
                    End If
                    ' Closes the nine-column sum of periods 1 to 9.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods range again starts at DateArray(17) and spans periods 1
                    ' to 9.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(8), the last day of period 9.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(8), the last day of period 9.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 10 is even, so it uses prefix 2_ and suffix (10 + 1) \ 2 = 5,
                        ' giving budget_2_5.
                        Stringa = Stringa & " sum(budget_2_5),"
                    Else
                        Stringa = Stringa & " sum(expenses_2_5), "
                    End If
                    ' This CASE is the ledger balance of period 10 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 10 starts the day after DateArray(8) and ends on DateArray(9).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 9, so period 10 ends on DateArray(9).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(8).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 10 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(9).
                    Stringa = Stringa & " END "
                ' With N_Interim = 11, the bounds read are DateArray(17), DateArray(9) and
                ' DateArray(10). The budget columns read run from _1_1 to _1_6.
                Case 11
                    ' The earlier periods are 1 to 10, covering five complete _1_/_2_ pairs up to
                    ' suffix 5.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                        Stringa = Stringa & " + budget_2_3 "
                        Stringa = Stringa & " + budget_1_4 "
                        Stringa = Stringa & " + budget_2_4 "
                        Stringa = Stringa & " + budget_1_5 "
                        Stringa = Stringa & " + budget_2_5 "
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                        Stringa = Stringa & " + expenses_2_3 "
                        Stringa = Stringa & " + expenses_1_4 "
                        Stringa = Stringa & " + expenses_2_4 "
                        Stringa = Stringa & " + expenses_1_5 "
                        Stringa = Stringa & " + expenses_2_5 "
                    End If
                    ' Closes the ten-column sum of periods 1 to 10.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods range spans periods 1 to 10, from DateArray(17) in one
                    ' BETWEEN.
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(9), the last day of period 10.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' When periods 1 to 10 hold no counted ledger rows for the account, this
                    ' column reads 0.
                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(9), the last day of period 10.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 11 is odd, so it uses prefix 1_ and suffix (11 + 1) \ 2 = 6,
                        ' giving budget_1_6.
                        Stringa = Stringa & " sum(budget_1_6),"
                    Else
                        Stringa = Stringa & " sum(expenses_1_6), "
                    End If
                    ' This CASE is the ledger balance of period 11 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 11 starts the day after DateArray(9) and ends on DateArray(10).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 10, so period 11 ends on DateArray(10).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(9).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' Case 11 ends here. Its two ranges together run from DateArray(17) to
                    ' DateArray(10).
                    Stringa = Stringa & " END "
                ' With N_Interim = 12, the bounds read are DateArray(17), DateArray(10) and
                ' DateArray(11). The budget columns read run from _1_1 to _2_6, every period
                ' column that any case reads.
                Case 12
                    ' The earlier periods are 1 to 11, so eleven columns are added, ending with
                    ' budget_1_6. Adding the period 12 column below gives the budget for all
                    ' twelve periods.
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        Stringa = Stringa & " sum(budget_1_1 "
                        Stringa = Stringa & " + budget_2_1 "
                        Stringa = Stringa & " + budget_1_2 "
                        Stringa = Stringa & " + budget_2_2 "
                        Stringa = Stringa & " + budget_1_3 "
                        Stringa = Stringa & " + budget_2_3 "
                        Stringa = Stringa & " + budget_1_4 "
                        Stringa = Stringa & " + budget_2_4 "
                        Stringa = Stringa & " + budget_1_5 "
                        Stringa = Stringa & " + budget_2_5 "
                        ' This piece has no trailing space, but the closing text on the next line
                        ' starts with one, so budget_1_6 and the parenthesis stay apart.
                        Stringa = Stringa & " + budget_1_6"
                    Else
                        Stringa = Stringa & " sum(expenses_1_1 "
                        Stringa = Stringa & " + expenses_2_1 "
                        Stringa = Stringa & " + expenses_1_2 "
                        Stringa = Stringa & " + expenses_2_2 "
                        Stringa = Stringa & " + expenses_1_3 "
                        Stringa = Stringa & " + expenses_2_3 "
                        Stringa = Stringa & " + expenses_1_4 "
                        Stringa = Stringa & " + expenses_2_4 "
                        Stringa = Stringa & " + expenses_1_5 "
                        Stringa = Stringa & " + expenses_2_5 "
                        Stringa = Stringa & " + expenses_1_6"
                    End If
                    ' Closes the eleven-column sum of periods 1 to 11.
                    Stringa = Stringa & " ),"

                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' The earlier-periods range spans periods 1 to 11, starting from
                    ' DateArray(17).
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' The earlier-periods balance ends on DateArray(10), the last day of period
                    ' 11.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    gg1 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' Both copies end on DateArray(10), the last day of period 11.
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 2))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " END "

                    ' This comma opens the period 12 pair. Like every other case, the fragment
                    ' still ends with END and no comma.
                    Stringa = Stringa & ", "
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) = True Then
                        ' Period 12 is even, so it uses prefix 2_ and suffix (12 + 1) \ 2 = 6,
                        ' giving budget_2_6. This is the highest suffix read by any case.
                        Stringa = Stringa & " sum(budget_2_6),"
                    Else
                        Stringa = Stringa & " sum(expenses_2_6), "
                    End If

                    ' This CASE is the ledger balance of period 12 alone.
                    Stringa = Stringa & " CASE WHEN "
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Period 12 starts the day after DateArray(10) and ends on DateArray(11).
                    ' DateArray(11) is the highest period bound read, so across all cases only
                    ' indices 0 to 11 and 17 are used.
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    ' N_Interim - 1 = 11, so period 12 ends on DateArray(11).
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    Stringa = Stringa & " IS NULL THEN 0 ELSE"
                    Stringa = Stringa & "("
                    Stringa = Stringa & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                    Stringa = Stringa & " FROM " & NomeContabilità & " "
                    Stringa = Stringa & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                    Stringa = Stringa & " and "
                    ' Same start as the WHEN copy, the day after DateArray(10).
                    gg1 = DateSerial(Year(DateArray(N_Interim - 2)), Month(DateArray(N_Interim - 2)), Day(DateArray(N_Interim - 2)) + 1)
                    If Option5 = True Then
                        Stringa = Stringa & " DataReport "
                    Else
                        Stringa = Stringa & " datatransazione "
                    End If
                    Stringa = Stringa & "  between " & StringaData(gg1)
                    Stringa = Stringa & " and " & StringaData(DateArray(N_Interim - 1))
                    Stringa = Stringa & " and (NOT EXISTS"
                    Stringa = Stringa & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    Stringa = Stringa & "  WHERE"
                    Stringa = Stringa & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                    Stringa = Stringa & " and B.idsede = " & NomeContabilità & ".idsede"
                    Stringa = Stringa & " and ("
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraE()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoChiusuraP()
                    Stringa = Stringa & " or"
                    Stringa = Stringa & " b.idconto = " & Id_contoApertura()
                    Stringa = Stringa & " )))  "
                    Stringa = Stringa & " )"

                    ' The last END of Case 12. Its two ranges together run from DateArray(17) to
                    ' DateArray(11). After it, the Select and the If close and Stringa becomes the
                    ' result.
                    Stringa = Stringa & " END "
            End Select
        End If

        ' Stringa is empty here only when N_Interim matched neither the IsNt test nor any Case
        ' from 1 to 12.
        F_EstraiInterimR = Stringa
    End Function

End Module
