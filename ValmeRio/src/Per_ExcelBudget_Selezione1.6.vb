' Builds one piece of SQL select-list text that places, for each period, a sum of planned figures
' beside the ledger balance of the same account. The only function, F_EstraiInterim, emits a
' single pair when IsNt holds for N_Interim. Otherwise it loops N from 0 to N_Interim - 1 and
' emits one pair for each Case of a twelve-Case Select. Each pair is a sum over the table named by
' NomeTabellaBudget, followed by a CASE that wraps two identical correlated subqueries over the
' ledger table named by NomeContabilità. Period ranges are cut from DateArray: the first starts at
' DateArray(17), and each later one starts the day after the previous end. The caller must append
' the text after an existing column of a query that groups by the budget table's IDConto.
Imports System
Partial Module Per_ExcelBudget_Selezione1


    ''' <summary>
    ''' Builds the select-list text that puts each period's budget or expense sum next to the ledger
    ''' balance of the same account for that period. It returns one pair of columns per period, in
    ''' period order. The ByRef parameters are only read here, never assigned. DateArray must hold
    ''' index 17 in every call, and also index 19 when twelve periods are built.
    ''' </summary>
    Function F_EstraiInterim(ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef NomeTabellaBudget As String, ByRef Option5 As Boolean) As String
        ' The text built here is a list of select columns, not a WHERE clause. It starts empty so
        ' that a run where the loop does nothing returns an empty string.
        Dim W_WHERE As String = ""
        ' This holds the first day of the range for the pair being built. It is reassigned before
        ' each use and never read across Cases.
        Dim DataReport2 As Date

        ' When IsNt(N_Interim) holds, a single pair is built. It uses the same columns and range
        ' as Case 0 (DateArray(17) to DateArray(0)) and ends with the closing parenthesis noted
        ' below.
        If IsNt(N_Interim) Then
            ' When Id_Valuta is 1001 or IsNt(Id_Valuta) holds, the Budget_ columns are summed;
            ' otherwise the Expenses_ columns with the same suffix are used. VB's Or evaluates
            ' both operands, so the comparison runs even when IsNt would already decide.
            If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                ' Each fragment begins with a comma, so the caller must append the result after at
                ' least one existing column. The sum column has no alias, so it can only be read
                ' by position, just before its euroexpenses column.
                W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Budget_1_1)," 'Folder
            Else

                ' As in the Budget_ branch, the fragment opens with a comma, so it can only follow
                ' an existing column. Its text ends with a comma and a space rather than a bare
                ' comma. The next appended string begins with a space, so the generated tokens
                ' stay separated in both branches.
                W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_1), " 'Folder
            End If
            ' A SUM over no matching rows gives NULL, so the CASE turns an account with no
            ' movements in the range into 0. The subquery is written twice, once for the NULL test
            ' and once for the value. Both copies must stay identical, or the test and the
            ' reported figure would describe different row sets.
            W_WHERE = W_WHERE & " CASE WHEN "
            ' This parenthesis opens the scalar subquery that IS NULL tests. Its partner is the
            ' lone closing parenthesis appended just before IS NULL, after the NOT EXISTS block.
            ' Removing either one leaves the CASE unbalanced.
            W_WHERE = W_WHERE & "("
            ' The balance is debit minus credit, cast to decimal(18, 2). A credit-heavy account
            ' therefore shows a negative figure.
            W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            ' NomeContabilità is not a parameter of this function, so the ledger table name is
            ' read from outside on every use. It is pasted in without quoting. The unqualified
            ' DareRendiconto and AvereRendiconto columns in the line above belong to this table,
            ' because it is the only one in the subquery's FROM.
            W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
            ' This correlated reference uses the budget table by the name in NomeTabellaBudget.
            ' The enclosing query must use that table under the same name, not an alias. It must
            ' also group by its IDConto, because the subquery sits beside an aggregate in the same
            ' select list.
            W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
            ' The date test is joined to the account test with AND. A ledger line is therefore
            ' summed only when it belongs to the budget row's account and also falls inside the
            ' range added next.
            W_WHERE = W_WHERE & " and "
            ' DateSerial rebuilds the date from year, month and day only, so any time of day in
            ' DateArray(17) is dropped. The first range starts at DateArray(17).
            DataReport2 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
            ' Option5 chooses which ledger date column the range applies to: DataReport when True,
            ' datatransazione otherwise. Both copies of the subquery in a pair use the same
            ' choice.
            If Option5 = True Then
                ' The date column name has a space on each side, so it sits between the AND
                ' already written and the BETWEEN that follows without running into either token.
                W_WHERE = W_WHERE & " DataReport "
            Else
                W_WHERE = W_WHERE & " datatransazione "
            End If
            ' BETWEEN includes both ends. Because each range starts the day after the previous
            ' end, consecutive periods never share a day. For example, an end of 31 Mar followed
            ' by an end of 30 Jun gives a second range of 1 Apr to 30 Jun.
            W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
            ' No quotes are added around either date here, so the text StringaData returns must
            ' already be a complete SQL date literal. For a first quarter, DateArray(17) = 1 Jan
            ' and DateArray(0) = 31 Mar give a range that includes both 1 Jan and 31 Mar.
            W_WHERE = W_WHERE & " and " & StringaData(DateArray(0))
            ' Whole transactions are left out, not just single lines. A line is dropped when any
            ' line with the same NumeroTransazione and idsede posts to one of the three accounts
            ' below. For example, if a transaction has one line on a cost account and one on the
            ' closing account, the cost line is excluded too, so that account's balance never
            ' includes it.
            W_WHERE = W_WHERE & " and (NOT EXISTS"
            ' The alias B lets the inner query read other lines of the same ledger table, while
            ' the bare NomeContabilità name still points at the outer line being summed. Without
            ' the alias, the correlation tests below would compare the outer line with itself.
            W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            W_WHERE = W_WHERE & "  WHERE"
            ' Matching NumeroTransazione ties the inner lines to the outer line's transaction. The
            ' account check below therefore looks across every line of that transaction, not only
            ' the line being summed.
            W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            ' The transaction must match on both number and idsede. Matching on the number alone
            ' would also drop lines from other sites that happen to use the same transaction
            ' number.
            W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
            ' The three account tests sit inside their own parentheses so the ORs stay grouped.
            ' Without them, AND would bind tighter than OR. A line posting to the second or third
            ' account would then match regardless of transaction number and idsede.
            W_WHERE = W_WHERE & " and ("
            ' The three account ids are pasted into the SQL as text. Each call must therefore
            ' return a value that SQL reads as an IDConto.
            W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
            ' Because the tests are joined by OR, a single line on any one of the three accounts
            ' is enough to exclude every line of its transaction.
            W_WHERE = W_WHERE & " or"
            ' The id returned here is compared with b.idconto as written. It needs no quoting only
            ' if the call returns a value SQL reads as a number or an already quoted literal.
            W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
            W_WHERE = W_WHERE & " or"
            W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
            ' The three closing parentheses end, in order, the OR group, the inner SELECT opened
            ' after NOT EXISTS, and the parenthesis opened just before NOT EXISTS. The trailing
            ' spaces keep the next token apart.
            W_WHERE = W_WHERE & " )))  "
            ' This closes the parenthesis opened before the first SELECT, so the whole subquery
            ' becomes the single operand that IS NULL tests.
            W_WHERE = W_WHERE & " )"
            ' When the sum is NULL, the CASE yields 0 so that the column is never NULL.
            W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
            ' The ELSE branch opens the second copy of the subquery. Its value becomes the column
            ' whenever the first copy returned a non-NULL sum.
            W_WHERE = W_WHERE & "("
            ' This copy repeats the first SELECT character for character. The debit-minus-credit
            ' order and the decimal(18, 2) cast must change in both copies together, or the CASE
            ' would test one figure and report another.
            W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
            ' The second copy must correlate on the same IDConto as the first, or the CASE could
            ' test one account's balance and report another's.
            W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
            W_WHERE = W_WHERE & " and "
            ' This recomputes the same start date as before the NULL test, so both copies of the
            ' subquery see the same range.
            DataReport2 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
            If Option5 = True Then
                W_WHERE = W_WHERE & " DataReport "
            Else
                W_WHERE = W_WHERE & " datatransazione "
            End If
            W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
            W_WHERE = W_WHERE & " and " & StringaData(DateArray(0))
            W_WHERE = W_WHERE & " and (NOT EXISTS"
            ' The alias B appears again in this second copy. Each alias is local to its own NOT
            ' EXISTS subquery, so the two copies do not clash.
            W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            W_WHERE = W_WHERE & "  WHERE"
            W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
            W_WHERE = W_WHERE & " and ("
            ' The three account functions are called again for this second copy, so building one
            ' pair calls each of them twice. Those calls must return the same ids for the two
            ' copies to agree.
            W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
            W_WHERE = W_WHERE & " or"
            W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
            W_WHERE = W_WHERE & " or"
            W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
            W_WHERE = W_WHERE & " )))  "
            W_WHERE = W_WHERE & " )"
            ' END closes the CASE opened before the first subquery. Dropping it leaves the select
            ' list unparsable.
            W_WHERE = W_WHERE & " END "
            ' This branch closes with a parenthesis after the alias, which the loop branch never
            ' adds. Text the caller places around the result must match the branch taken.
            W_WHERE = W_WHERE & " as euroexpenses_1_1)"
        Else

            ' One column pair is added for each value of N from 0 to N_Interim - 1. Only N from 0
            ' to 11 has a Case, so an N_Interim above 12 adds nothing past twelve pairs. A zero or
            ' negative N_Interim skips the loop, and the function returns an empty string.
            For N = 0 To N_Interim - 1
                ' N sets the column suffix as _{(N Mod 2) + 1}_{(N \ 2) + 1}. For example, N = 0
                ' gives _1_1, N = 1 gives _2_1, N = 5 gives _2_3 and N = 11 gives _2_6. Every Case
                ' repeats the same SQL text. A change to the filter or the exclusion list must be
                ' made in all twelve Cases, in both copies inside each Case, and in the
                ' single-period branch above.
                Select Case N
                    ' The first period has no earlier end date to continue from, so its start
                    ' comes from DateArray(17), as in the single-period branch.
                    Case 0

                        ' Every Case repeats this Id_Valuta test on its own, and the test does not
                        ' depend on N. A change to how Budget_ or Expenses_ columns are chosen
                        ' must be made in all twelve Cases and in the single-period branch.
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Budget_1_1)," 'Folder
                        Else

                            ' The Expenses_ column carries the same _1_1 suffix as the Budget_
                            ' one. The branch therefore changes only the column prefix, never the
                            ' period that is summed.
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_1), " 'Folder
                        End If
                        ' Each piece of text begins with a space. Removing one would join two SQL
                        ' tokens together.
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        ' The cast is applied once to the finished sum rather than to each line,
                        ' so rounding to two decimals happens once per account and range.
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        ' The subquery is correlated on IDConto with the outer budget row. Each
                        ' grouped account therefore gets its own ledger balance, in the same
                        ' output row as that account's planned sum.
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' Only the date part of DateArray(17) survives. For example, 15 Jan 2024
                        ' at 10:30 becomes 15 Jan 2024 at midnight before StringaData formats it.
                        DataReport2 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        ' For N = 0 this is DateArray(0), the same end date as the single-period
                        ' branch.
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        ' The exclusion block in the loop is built the same way as in the
                        ' single-period branch. It is a NOT EXISTS keyed on transaction number and
                        ' idsede, with three account ids joined by OR.
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        ' A SQL sum is NULL when no ledger line passes the account, date and
                        ' exclusion filters, and also when every summed difference is NULL. Both
                        ' situations give 0 here.
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(17)), Month(DateArray(17)), Day(DateArray(17)))
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        ' END comes after the ELSE subquery and before the alias. The alias
                        ' therefore names the whole CASE expression, not the second subquery
                        ' alone.
                        W_WHERE = W_WHERE & " END "
                        ' The alias suffix matches the summed budget or expense column, so each
                        ' actual figure can be paired with its planned figure by name.
                        W_WHERE = W_WHERE & " As euroexpenses_1_1 "
                    ' From Case 1 onward, the start is the previous element plus one day, and the
                    ' end is DateArray(N). DateArray is therefore expected to be in ascending
                    ' order; an earlier end than start makes BETWEEN match no rows, and the CASE
                    ' then yields 0.
                    Case 1
                        ' N = 1 gives suffix _2_1, since (1 Mod 2) + 1 = 2 and (1 \ 2) + 1 = 1.
                        ' This pair therefore follows the _1_1 pair in the output, which keeps the
                        ' periods in order.
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Budget_2_1), " 'Folder
                        Else

                            ' The Expenses_2_1 column is summed only when Id_Valuta differs from
                            ' 1001 and IsNt does not hold for it. The same condition decides the
                            ' prefix in every Case.
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_2_1), " 'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        ' From this Case on, the subquery text is the same as in Case 0 except for
                        ' the start date. The start is built from DateArray(N - 1) instead of
                        ' DateArray(17).
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        ' The outer table is named through NomeTabellaBudget in every Case, so all
                        ' pairs from one call correlate with the same budget table.
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' Each range starts the day after the previous range ends. DateSerial
                        ' rolls an overflowing day into the next month or year. For example, 31
                        ' Jan 2024 gives DateSerial(2024, 1, 32), which is 1 Feb 2024, and 31 Dec
                        ' 2024 gives 1 Jan 2025.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        ' The end date is passed to StringaData as stored, without DateSerial, so
                        ' any time of day it holds is kept. The start, by contrast, is rebuilt at
                        ' midnight.
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        ' Only the first copy is tested. When it is NULL, the column is 0 and the
                        ' ELSE subquery plays no part in the result.
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' This must equal the start used for the NULL test above. Both use
                        ' DateArray(N - 1) plus one day.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        ' The alias suffix _2_1 matches the Budget_2_1 or Expenses_2_1 sum added
                        ' at the top of this Case, so both columns of each pair share a suffix.
                        W_WHERE = W_WHERE & " As euroexpenses_2_1 "
                    ' Cases 2 to 10 repeat the Case 1 pattern. Only the column suffix and alias
                    ' change, following the mapping given at the Select Case.
                    Case 2
                        'Folder
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 2 gives suffix _1_2, since (2 Mod 2) + 1 = 1 and (2 \ 2) + 1 =
                            ' 2. Both the planned column here and the alias at the end of this
                            ' Case use it.
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Budget_1_2), " 'Folder
                        Else

                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_2), " 'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' The start is the day after DateArray(1). With DateArray(1) = 30 Jun 2024
                        ' the range begins on 1 Jul 2024 and runs to DateArray(2). A ledger line
                        ' dated 30 Jun is counted in the Case 1 pair and not here.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        ' When N_Interim is at least 3, the text now holds three pairs in the
                        ' order _1_1, _2_1 and _1_2, each opened by its own leading comma.
                        W_WHERE = W_WHERE & " As euroexpenses_1_2 "
                    Case 3
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 3 gives suffix _2_2. This Budget_ fragment begins with a comma
                            ' and two spaces, while the Expenses_ one has one space; SQL treats
                            ' both alike.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_2_2), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_2_2), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' Month ends roll forward through DateSerial. With DateArray(2) = 30 Sep
                        ' 2024 the call is DateSerial(2024, 9, 31), which gives 1 Oct 2024.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        ' This alias has no trailing space. The next Case's text starts with a
                        ' comma, so the tokens still stay apart in the final string.
                        W_WHERE = W_WHERE & " As euroexpenses_2_2"
                    Case 4
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 4 gives suffix _1_3, since 4 Mod 2 = 0 and 4 \ 2 = 2, each then
                            ' increased by one.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_1_3), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_3), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' DateSerial also handles February. DateArray(3) = 28 Feb 2023 gives
                        ' DateSerial(2023, 2, 29), which is 1 Mar 2023. In a leap year, 28 Feb
                        ' 2024 gives 29 Feb 2024.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        ' If DateArray(4) falls exactly one day after DateArray(3), the range here
                        ' covers that single day, because BETWEEN includes both ends.
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        ' Only a NULL sum is turned into 0. A real balance of zero, where debits
                        ' equal credits, comes through the ELSE copy and also reads 0, so the
                        ' column cannot tell the two apart.
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        W_WHERE = W_WHERE & " As euroexpenses_1_3"
                    Case 5
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 5 gives suffix _2_3, since (5 Mod 2) + 1 = 2 and (5 \ 2) + 1 =
                            ' 3.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_2_3), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_2_3), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' The start is the day after DateArray(4). With DateArray(4) = 30 Apr 2024
                        ' the call is DateSerial(2024, 4, 31), which gives 1 May 2024.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        ' With N_Interim = 6 the loop ends after this Case, so six pairs are
                        ' returned. In that run the loop reads only DateArray(0) to DateArray(5),
                        ' plus DateArray(17) in Case 0.
                        W_WHERE = W_WHERE & " As euroexpenses_2_3 "
                    Case 6
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 6 gives suffix _1_4, since 6 Mod 2 = 0 and 6 \ 2 = 3, each then
                            ' increased by one.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_1_4), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_4), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' This Case reads DateArray(5) for the start and DateArray(6) for the end.
                        ' Both elements must already hold dates whenever N_Interim is 7 or more.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        W_WHERE = W_WHERE & " As euroexpenses_1_4"
                    Case 7
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 7 gives suffix _2_4, since (7 Mod 2) + 1 = 2 and (7 \ 2) + 1 =
                            ' 4.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_2_4), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_2_4), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' The start is the day after DateArray(6). With DateArray(6) = 31 Jul 2024
                        ' the call is DateSerial(2024, 7, 32), which gives 1 Aug 2024.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        ' When N_Interim is 8, this is the last alias written, and the returned
                        ' text ends without a trailing space.
                        W_WHERE = W_WHERE & " As euroexpenses_2_4"
                    Case 8
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 8 gives suffix _1_5, since 8 Mod 2 = 0 and 8 \ 2 = 4, each then
                            ' increased by one.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_1_5), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_5), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' The start is the day after DateArray(7). With DateArray(7) = 31 Aug 2024
                        ' the call is DateSerial(2024, 8, 32), which gives 1 Sep 2024.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        W_WHERE = W_WHERE & " As euroexpenses_1_5"
                    Case 9
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 9 gives suffix _2_5, since (9 Mod 2) + 1 = 2 and (9 \ 2) + 1 =
                            ' 5.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_2_5), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_2_5), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' The start is the day after DateArray(8). With DateArray(8) = 30 Sep 2024
                        ' the range begins on 1 Oct 2024 and ends at DateArray(9).
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        W_WHERE = W_WHERE & " As euroexpenses_2_5"
                    Case 10
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            ' N = 10 gives suffix _1_6, since 10 Mod 2 = 0 and 10 \ 2 = 5, each
                            ' then increased by one. The space before the comma in this Budget_
                            ' fragment does not change the SQL.
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_1_6) , "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_1_6), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        ' This is the last Case whose range ends at DateArray(N). The next Case
                        ' reads a different element for its end.
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(N))
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        W_WHERE = W_WHERE & " As euroexpenses_1_6"
                    ' The start still follows DateArray(10) plus one day. Only the end date
                    ' differs from the other Cases.
                    Case 11
                        ' N = 11 gives suffix _2_6, since (11 Mod 2) + 1 = 2 and (11 \ 2) + 1 = 6.
                        ' This is the highest suffix the loop can write.
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            W_WHERE = W_WHERE & ",  sum(" & NomeTabellaBudget & ".Budget_2_6), "  'Folder
                        Else
                            W_WHERE = W_WHERE & ", sum(" & NomeTabellaBudget & ".Expenses_2_6), "  'Folder
                        End If
                        W_WHERE = W_WHERE & " CASE WHEN "
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        ' With DateArray(10) = 30 Nov 2024 and DateArray(19) = 31 Dec 2024, the
                        ' last range runs from 1 Dec to 31 Dec 2024, with both days included.
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        ' The last range ends at DateArray(19), not DateArray(11). DateArray(11)
                        ' is never read, and DateArray needs at least 20 elements once N_Interim
                        ' reaches 12.
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(19))
                        ' After the end date, the exclusion block is the same as in every other
                        ' Case: the same three accounts, matched on transaction number and idsede.
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " IS NULL THEN 0 ELSE"
                        W_WHERE = W_WHERE & "("
                        W_WHERE = W_WHERE & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                        W_WHERE = W_WHERE & " FROM " & NomeContabilità & " "
                        W_WHERE = W_WHERE & " where " & NomeContabilità & ".IDConto = " & NomeTabellaBudget & ".IDConto "
                        W_WHERE = W_WHERE & " and "
                        DataReport2 = DateSerial(Year(DateArray(N - 1)), Month(DateArray(N - 1)), Day(DateArray(N - 1)) + 1)
                        If Option5 = True Then
                            W_WHERE = W_WHERE & " DataReport "
                        Else
                            W_WHERE = W_WHERE & " datatransazione "
                        End If
                        W_WHERE = W_WHERE & "  between " & StringaData(DataReport2)
                        ' This is the same end date as the NULL-test copy above. Both must name
                        ' DateArray(19) so the test and the value cover the same range.
                        W_WHERE = W_WHERE & " and " & StringaData(DateArray(19))
                        ' From here on, the exclusion block and the closing text of the CASE match
                        ' every other Case. Only the alias that follows differs.
                        W_WHERE = W_WHERE & " and (NOT EXISTS"
                        W_WHERE = W_WHERE & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                        W_WHERE = W_WHERE & "  WHERE"
                        W_WHERE = W_WHERE & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                        W_WHERE = W_WHERE & " and B.idsede = " & NomeContabilità & ".idsede"
                        W_WHERE = W_WHERE & " and ("
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraE()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoChiusuraP()
                        W_WHERE = W_WHERE & " or"
                        W_WHERE = W_WHERE & " b.idconto = " & Id_contoApertura()
                        W_WHERE = W_WHERE & " )))  "
                        W_WHERE = W_WHERE & " )"
                        W_WHERE = W_WHERE & " END "
                        ' When N_Interim is 12 or more, this alias and its trailing space are the
                        ' last text the loop adds before the function returns.
                        W_WHERE = W_WHERE & " As euroexpenses_2_6 "
                End Select
            Next N
        End If
        ' The result holds one pair of columns per period built. It is an empty string when the
        ' loop does not run.
        F_EstraiInterim = W_WHERE
    End Function


End Module
