' Builds a SQL select-list fragment with two aggregate columns. budgetP is the sum over all months
' before the chosen month, and budget is the sum for the chosen month alone. N_Interim picks the
' month, from 1 to 12. The Id_Valuta value picks between the budget_ and expenses_ column
' families. Month m reads the column suffixed _A_B, where B is m divided by two and rounded up,
' and A is 1 for odd months and 2 for even ones: month 1 is _1_1, month 2 is _2_1, month 3 is
' _1_2, and month 12 is _2_6. The fragment names no table and ends with a comma, so the caller
' must splice it into a larger query ahead of further select items.
Partial Module Per_ExcelBudget_Selezione1
    ''' <summary>
    ''' Only N_Interim and Id_Valuta shape the result. The text is built by appending pieces to
    ''' Condimento: first the budgetP expression, then the budget expression. Each fragment that is
    ''' produced starts with a space and ends with a comma. A value that reaches the Select Case but
    ''' is not 1 to 12 matches no Case, so the function returns an empty string, and the caller gets
    ''' no columns at all.
    ''' </summary>
    Public Function F_EstraiBudgetEu(ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef NomeTabellaBudget As String, ByRef Option5 As Boolean) As String
        ' Starts empty so that an unmatched N_Interim yields "" rather than a partial expression.
        Dim Condimento As String = ""
        ' The IsNt(N_Interim) case is handled like month 1. Nothing comes before the first month,
        ' so budgetP is the literal 0 instead of a sum, and budget reads the _1_1 column.
        If IsNt(N_Interim) Then

            Condimento = Condimento & " 0  as budgetP,"
            ' This test is repeated in every branch. When Id_Valuta equals 1001 or IsNt(Id_Valuta)
            ' holds, the budget_ columns are read; otherwise the expenses_ columns are. Changing
            ' the rule means editing every copy, or the budgetP and budget halves of one fragment
            ' could come from different families.
            If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                Condimento = Condimento & " sum(budget_1_1)  as budget,"
            Else
                Condimento = Condimento & " sum(expenses_1_1)  as budget, "
            End If
        ElseIf N_Interim = 1 Then
            Condimento = Condimento & " 0  as budgetP,"
            If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                Condimento = Condimento & " sum(budget_1_1)  as budget,"
            Else
                Condimento = Condimento & " sum(expenses_1_1)  as budget, "
            End If
        Else
            ' Months 2 to 12 are built by listing the columns explicitly. There is no Case Else,
            ' so 0, 13 or a negative value leaves Condimento empty.
            Select Case N_Interim


                Case 1
                    Condimento = Condimento & " 0  as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1)  as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_1_1)  as budget, "
                    End If
                ' Worked example for N_Interim = 2 with Id_Valuta = 1001: the result is "
                ' sum(budget_1_1 )  as budgetP, sum(budget_2_1) as budget,". budgetP covers
                ' January only, and budget is February's own column.
                Case 2 ' Febbraio
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1"
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                    End If
                    ' The closing parenthesis and the budgetP alias are appended after the If.
                    ' Each family branch must therefore open exactly one "sum(" and leave it
                    ' unclosed.
                    Condimento = Condimento & " )  as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_2_1) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_2_1)  as budget, "
                    End If

                ' From here each case opens with sum( and the first month's column, then adds " +
                ' column" for every later month before N_Interim. For month 3 that gives budgetP =
                ' sum(budget_1_1 + budget_2_1), while budget reads budget_1_2, the first column of
                ' the second pair.
                Case 3 ' Marzo
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                    End If
                    ' The budget column for month m is always the column that the case for month
                    ' m+1 adds last to its budgetP list. Keeping the two lists in step is what
                    ' makes budgetP at m+1 equal budgetP at m plus budget at m.
                    Condimento = Condimento & " ) as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_2) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_1_2) as budget, "
                    End If
                ' Month 4 closes the second pair. budgetP adds three columns, _1_1, _2_1 and _1_2,
                ' and budget reads _2_2.
                Case 4 ' Aprile
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                    End If
                    Condimento = Condimento & " ) as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_2_2) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_2_2)  as budget, "
                    End If

                ' Worked example for N_Interim = 5 with the expenses_ family: budgetP =
                ' sum(expenses_1_1 + expenses_2_1 + expenses_1_2 + expenses_2_2) and budget =
                ' sum(expenses_1_3). Four prior months are added, and month 5 opens the third
                ' pair.
                Case 5 ' Maggio
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                    End If

                    ' The addition happens inside each row before SUM aggregates. Under standard
                    ' SQL null rules, a row where any added column is null contributes nothing to
                    ' budgetP, yet the same row can still count toward budget.
                    Condimento = Condimento & " ) as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_3) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_1_3) as budget, "
                    End If

                ' Month 6 adds five prior columns, through _1_3, and reads _2_3 as budget. This
                ' completes the third pair.
                Case 6 ' Giugno
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                    End If
                    Condimento = Condimento & " )  as budgetP,"

                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_2_3) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_2_3) as budget, "
                    End If
                ' Month 7 adds six prior columns, through _2_3, and budget moves to _1_4, the
                ' first column of the fourth pair.
                Case 7 ' Luglio
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                        Condimento = Condimento & " + budget_2_3 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                        Condimento = Condimento & " + expenses_2_3 "

                    End If

                    Condimento = Condimento & " ) as budgetP,"

                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_4) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_1_4) as budget, "
                    End If

                ' Month 8 adds seven prior columns, ending at _1_4, and reads _2_4 as budget.
                Case 8 ' Agosto
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                        Condimento = Condimento & " + budget_2_3 "
                        Condimento = Condimento & " + budget_1_4 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                        Condimento = Condimento & " + expenses_2_3 "
                        Condimento = Condimento & " + expenses_1_4 "

                    End If

                    Condimento = Condimento & " ) as budgetP,"


                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_2_4) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_2_4) as budget, "
                    End If

                ' Month 9 adds eight prior columns, through _2_4, and budget reads _1_5.
                Case 9 ' Settembre
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                        Condimento = Condimento & " + budget_2_3 "
                        Condimento = Condimento & " + budget_1_4 "
                        Condimento = Condimento & " + budget_2_4 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                        Condimento = Condimento & " + expenses_2_3 "
                        Condimento = Condimento & " + expenses_1_4 "
                        Condimento = Condimento & " + expenses_2_4 "

                    End If
                    Condimento = Condimento & " ) as budgetP,"


                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_5) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_1_5) as budget, "
                    End If

                ' Month 10 adds nine prior columns, ending at _1_5, and budget reads _2_5.
                Case 10 ' Ottobre
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                        Condimento = Condimento & " + budget_2_3 "
                        Condimento = Condimento & " + budget_1_4 "
                        Condimento = Condimento & " + budget_2_4 "
                        Condimento = Condimento & " + budget_1_5 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                        Condimento = Condimento & " + expenses_2_3 "
                        Condimento = Condimento & " + expenses_1_4 "
                        Condimento = Condimento & " + expenses_2_4 "
                        Condimento = Condimento & " + expenses_1_5 "

                    End If
                    Condimento = Condimento & " ) as budgetP,"

                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_2_5) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_2_5) as budget, "
                    End If

                ' Month 11 adds ten prior columns, through _2_5, and budget reads _1_6, the first
                ' column of the last pair.
                Case 11 ' Novembre

                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                        Condimento = Condimento & " + budget_2_3 "
                        Condimento = Condimento & " + budget_1_4 "
                        Condimento = Condimento & " + budget_2_4 "
                        Condimento = Condimento & " + budget_1_5 "
                        Condimento = Condimento & " + budget_2_5 "
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                        Condimento = Condimento & " + expenses_2_3 "
                        Condimento = Condimento & " + expenses_1_4 "
                        Condimento = Condimento & " + expenses_2_4 "
                        Condimento = Condimento & " + expenses_1_5 "
                        Condimento = Condimento & " + expenses_2_5 "
                    End If
                    Condimento = Condimento & " ) as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_6) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_1_6) as budget, "
                    End If


                ' Month 12 adds eleven prior columns, through _1_6, and reads _2_6 as budget. That
                ' is the highest suffix referenced anywhere, so no column beyond the sixth pair is
                ' assumed to exist.
                Case 12 ' Dicembre
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_1_1 "
                        Condimento = Condimento & " + budget_2_1 "
                        Condimento = Condimento & " + budget_1_2 "
                        Condimento = Condimento & " + budget_2_2 "
                        Condimento = Condimento & " + budget_1_3 "
                        Condimento = Condimento & " + budget_2_3 "
                        Condimento = Condimento & " + budget_1_4 "
                        Condimento = Condimento & " + budget_2_4 "
                        Condimento = Condimento & " + budget_1_5 "
                        Condimento = Condimento & " + budget_2_5 "
                        ' This piece lacks a trailing space, but the closer appended next starts
                        ' with " )", so the SQL text still separates the column name from the
                        ' parenthesis.
                        Condimento = Condimento & " + budget_1_6"
                    Else
                        Condimento = Condimento & " sum(expenses_1_1 "
                        Condimento = Condimento & " + expenses_2_1 "
                        Condimento = Condimento & " + expenses_1_2 "
                        Condimento = Condimento & " + expenses_2_2 "
                        Condimento = Condimento & " + expenses_1_3 "
                        Condimento = Condimento & " + expenses_2_3 "
                        Condimento = Condimento & " + expenses_1_4 "
                        Condimento = Condimento & " + expenses_2_4 "
                        Condimento = Condimento & " + expenses_1_5 "
                        Condimento = Condimento & " + expenses_2_5 "
                        Condimento = Condimento & " + expenses_1_6"
                    End If

                    ' As in the other cases, this closer pairs with the single "sum(" opened by
                    ' the first column above. Adding or removing a column line here does not
                    ' change the parenthesis count.
                    Condimento = Condimento & " ) as budgetP,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        Condimento = Condimento & " sum(budget_2_6) as budget,"
                    Else
                        Condimento = Condimento & " sum(expenses_2_6) as budget, "
                    End If
            End Select
        End If

        ' The returned text keeps its trailing comma, for example "... as budget,". A caller that
        ' places it last in a select list must append another item or strip the comma before
        ' running the query.
        Return Condimento

    End Function


End Module
