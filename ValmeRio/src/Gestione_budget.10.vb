' Calcola_totali fills the budget form's summary boxes from the database: the project's net ledger
' movement, the budget total for the chosen revision and its converted amount, the implied
' exchange rate, what is left after the twelve allocation columns, the co-funding amounts with
' their percentages, and the quota split. It reads shared members `sql`, `cn`, `C_Progetto`,
' `NomePc` and `revisione.Text`, and most figures come from the table `TmpRevision` suffixed with
' `NomePc`, which must be filled before the call. Later steps parse text boxes written by earlier
' ones, so the order of the blocks matters. It ends by handing over to `Calcola_Totali_conto`.
Partial Class Gestione_budget
    Inherits System.Windows.Forms.Form
    Private Sub Calcola_totali()
        ' The two recordsets are reused for every query. Each `Open` is paired with a `Close`
        ' before the next one, because ADO raises an error when an already open recordset is
        ' opened again.
        Dim rs_1 As New ADODB.Recordset, rs_2 As New ADODB.Recordset
        Dim i_cont As Double
        i_cont = 0
        ' From here on, any error jumps to `errori`, which only shows the message. Boxes written
        ' before the failure keep their new values and the later ones keep their old values.
        On Error GoTo errori
        ' Both boxes are reset to 0.00 and not written again in this method. The `TriState`
        ' arguments force a leading zero and parentheses for negatives.
        Me.Text83.Text = FormatNumber(0, 2, TriState.True, TriState.True)
        Me.SaldoBudget.Text = FormatNumber(0, 2, TriState.True, TriState.True)
        With rs_1
            ' Nets deposits against withdrawals over the project's ledger rows, so rows of 500/0
            ' and 0/200 give 300. With no rows the sum is null and `i_cont` stays 0.
            sql = "Select sum(eurodepositi-europrelievi) as spese from partitadoppia where idprogetto = " & C_Progetto
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            i_cont = 0
            If Not .EOF Then
                If Not IsNt(.Fields("Spese").Value) Then
                    i_cont = .Fields("Spese").Value
                End If
            End If
            .Close()
        End With
        Me.Text85.Text = FormatNumber(i_cont, 2)
        If F_ValutaReport(C_Progetto) = 1001 Then
            sql = "SELECT Sum(Budget_1_1) AS Budget1, Sum(Budget_2_1) AS Budget2, " _
                & " Sum(Budget_1_2) AS Budget3, " _
                & " Sum(Budget_2_2) AS Budget4, " _
                & " Sum(Budget_1_3) AS Budget5, " _
                & " Sum(Budget_2_3) AS Budget6, " _
                & " Sum(Budget_1_4) AS Budget7, " _
                & " Sum(Budget_2_4) AS Budget8, " _
                & " Sum(Budget_1_5) AS Budget9, " _
                & " Sum(Budget_2_5) AS Budget10, " _
                & " Sum(Budget_1_6) AS Budget11, " _
                & " Sum(Budget_2_6) AS Budget12 " _
                & " FROM TmpRevision" & NomePc
        Else
            sql = "SELECT Sum(expenses_1_1) AS Budget1, Sum(expenses_2_1) AS Budget2, " _
                & " Sum(expenses_1_2) AS Budget3, " _
                & " Sum(expenses_2_2) AS Budget4, " _
                & " Sum(expenses_1_3) AS Budget5, " _
                & " Sum(expenses_2_3) AS Budget6, " _
                & " Sum(expenses_1_4) AS Budget7, " _
                & " Sum(expenses_2_4) AS Budget8, " _
                & " Sum(expenses_1_5) AS Budget9, " _
                & " Sum(expenses_2_5) AS Budget10, " _
                & " Sum(expenses_1_6) AS Budget11, " _
                & " Sum(expenses_2_6) AS Budget12 " _
                & " FROM TmpRevision" & NomePc
        End If
        On Error GoTo errori
        ' Picks the budget column by revision number: 0 takes `budgetapproved` or `budgetProposal`
        ' depending on the report currency, and 1 to 5 take `budgetrevisedN`. The text is compared
        ' as a number. A value outside 0 to 5 opens nothing, so the field read below raises an
        ' error and control goes to `errori`.
        If revisione.Text = 0 Then
            If F_ValutaReport(C_Progetto) = 1001 Then
                rs_2.Open("SELECT Sum(budgetapproved) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Else
                rs_2.Open("SELECT Sum(budgetProposal) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            End If
        ElseIf revisione.Text = 1 Then
            rs_2.Open("SELECT Sum(budgetrevised1) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ElseIf revisione.Text = 2 Then
            rs_2.Open("SELECT Sum(budgetrevised2) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ElseIf revisione.Text = 3 Then
            rs_2.Open("SELECT Sum(budgetrevised3) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ElseIf revisione.Text = 4 Then
            rs_2.Open("SELECT Sum(budgetrevised4) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ElseIf revisione.Text = 5 Then
            rs_2.Open("SELECT Sum(budgetrevised5) AS SommaBudget FROM TmpRevision" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End If
        ' In non-1001 currency the raw total is divided by the project's budget rate. With a total
        ' of 12000 and a rate of 1.2, `s_budgetapproved` shows 10,000.00 and
        ' `s_budgetapprovedValuta` shows 12,000.00. In 1001 currency both boxes show the same
        ' total.
        If Not IsNt(rs_2.Fields("SommaBudget").Value) Then
            If F_ValutaReport(C_Progetto) = 1001 Then
                Me.s_budgetapproved.Text = FormatNumber(rs_2.Fields("SommaBudget").Value, 2)
            Else
                Me.s_budgetapproved.Text = FormatNumber(rs_2.Fields("SommaBudget").Value / GestisciBudgetTmp.F_TassoBudget(C_Progetto), 2)
            End If
            Me.s_budgetapprovedValuta.Text = FormatNumber(rs_2.Fields("SommaBudget").Value, 2)
        Else
            Me.s_budgetapproved.Text = FormatNumber(0, 2)
            Me.s_budgetapprovedValuta.Text = FormatNumber(0, 2)
        End If
        rs_2.Close()
        ' Repeats the column choice made above and overwrites `s_budgetapprovedValuta` with the
        ' raw total, so both selections must list the same columns if either changes.
        If revisione.Text = 0 Then
            If F_ValutaReport(C_Progetto) = 1001 Then
                sql = "SELECT Sum(budgetapproved) AS SommaBudget FROM TmpRevision" & NomePc
            Else
                sql = "SELECT Sum(budgetProposal) AS SommaBudget FROM TmpRevision" & NomePc
            End If
        ElseIf revisione.Text = 1 Then
            sql = "SELECT Sum(budgetrevised1) AS SommaBudget FROM TmpRevision" & NomePc
        ElseIf revisione.Text = 2 Then
            sql = "SELECT Sum(budgetrevised2) AS SommaBudget FROM TmpRevision" & NomePc
        ElseIf revisione.Text = 3 Then
            sql = "SELECT Sum(budgetrevised3) AS SommaBudget FROM TmpRevision" & NomePc
        ElseIf revisione.Text = 4 Then
            sql = "SELECT Sum(budgetrevised4) AS SommaBudget FROM TmpRevision" & NomePc
        ElseIf revisione.Text = 5 Then
            sql = "SELECT Sum(budgetrevised5) AS SommaBudget FROM TmpRevision" & NomePc
        End If
        rs_2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsNt(rs_2.Fields(0).Value) Then
            Me.s_budgetapprovedValuta.Text = FormatNumber(rs_2.Fields("SommaBudget").Value, 2)
        Else
            Me.s_budgetapprovedValuta.Text = FormatNumber(0, 2)
        End If
        rs_2.Close()
        If Not IsNt(Me.s_budgetapproved.Text) Then
            ' The rate is the raw total over the converted one, to five decimals: 12000 / 10000
            ' gives 1.20000. A zero converted total leaves `RealRate` unchanged rather than
            ' dividing by zero.
            If CDbl(Me.s_budgetapproved.Text) <> 0 Then Me.RealRate.Text = FormatNumber((CDbl(Me.s_budgetapprovedValuta.Text) + 0) / CDbl(Me.s_budgetapproved.Text), 5)
        End If
        'calcolo le voci--------
        If F_ValutaReport(C_Progetto) = 1001 Then
            sql = "SELECT "
            If revisione.Text = 0 Then
                ' Inside this branch the inner test always matches, so revision 0 takes
                ' `budgetapproved`. In the matching spot of the other branch it never matches, so
                ' revision 0 takes `budgetProposal`.
                If F_ValutaReport(C_Progetto) = 1001 Then
                    sql = sql & vbCrLf & " Sum(budgetapproved "
                Else
                    sql = sql & vbCrLf & " Sum(budgetProposal "
                End If
            ElseIf revisione.Text = 1 Then
                sql = sql & vbCrLf & " Sum(budgetrevised1 "
            ElseIf revisione.Text = 2 Then
                sql = sql & vbCrLf & " Sum(budgetrevised2 "
            ElseIf revisione.Text = 3 Then
                sql = sql & vbCrLf & " Sum(budgetrevised3 "
            ElseIf revisione.Text = 4 Then
                sql = sql & vbCrLf & " Sum(budgetrevised4 "
            ElseIf revisione.Text = 5 Then
                sql = sql & vbCrLf & " Sum(budgetrevised5 "
            End If
            ' Each fragment ends with a minus so the next line continues the subtraction, and
            ' dropping one would break the SQL. Per row, a budget of 1000 with 200 and 150
            ' allocated and zeros elsewhere adds 650. A null in any column makes that row's
            ' difference null, so `Sum` skips the whole row.
            sql = sql & vbCrLf & " -Budget_1_1-"
            sql = sql & vbCrLf & " Budget_2_1 -"
            sql = sql & vbCrLf & " Budget_1_2-"
            sql = sql & vbCrLf & " Budget_2_2- "
            sql = sql & vbCrLf & " Budget_1_3- "
            sql = sql & vbCrLf & " Budget_2_3- "
            sql = sql & vbCrLf & " Budget_1_4- "
            sql = sql & vbCrLf & "  Budget_2_4- "
            sql = sql & vbCrLf & " Budget_1_5- "
            sql = sql & vbCrLf & " Budget_2_5- "
            sql = sql & vbCrLf & " Budget_1_6- "
            ' The closing parenthesis ends the `Sum(` opened in the revision branch above.
            sql = sql & vbCrLf & " Budget_2_6) As SommaBudget "
            sql = sql & vbCrLf & " FROM TmpRevision" & NomePc
        Else
            sql = "SELECT "
            If revisione.Text = 0 Then
                If F_ValutaReport(C_Progetto) = 1001 Then
                    sql = sql & vbCrLf & " Sum(budgetapproved "
                Else
                    sql = sql & vbCrLf & " Sum(budgetProposal "
                End If
            ElseIf revisione.Text = 1 Then
                sql = sql & vbCrLf & " Sum(budgetrevised1 "
            ElseIf revisione.Text = 2 Then
                sql = sql & vbCrLf & " Sum(budgetrevised2 "
            ElseIf revisione.Text = 3 Then
                sql = sql & vbCrLf & " Sum(budgetrevised3 "
            ElseIf revisione.Text = 4 Then
                sql = sql & vbCrLf & " Sum(budgetrevised4 "
            ElseIf revisione.Text = 5 Then
                sql = sql & vbCrLf & " Sum(budgetrevised5 "
            End If
            sql = sql & vbCrLf & " - expenses_1_1-"
            sql = sql & vbCrLf & " expenses_2_1 -"
            sql = sql & vbCrLf & " expenses_1_2-"
            sql = sql & vbCrLf & " expenses_2_2- "
            sql = sql & vbCrLf & " expenses_1_3- "
            sql = sql & vbCrLf & " expenses_2_3- "
            sql = sql & vbCrLf & " expenses_1_4- "
            sql = sql & vbCrLf & " expenses_2_4- "
            sql = sql & vbCrLf & " expenses_1_5- "
            sql = sql & vbCrLf & " expenses_2_5- "
            sql = sql & vbCrLf & " expenses_1_6- "
            sql = sql & vbCrLf & " expenses_2_6) As SommaBudget "
            sql = sql & vbCrLf & " FROM TmpRevision" & NomePc
        End If
        rs_1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An all-null result, for example an empty table, shows 0.00 instead of failing in
        ' `FormatNumber`.
        If Not IsNt(rs_1.Fields(0).Value) Then
            Me.Testo39.Text = FormatNumber(rs_1.Fields("SommaBudget").Value, 2)
        Else
            Me.Testo39.Text = FormatNumber(0, 2)
        End If
        rs_1.Close()
        '------------------------
        'calcolo il contribution
        sql = "SELECT Sum(budgetapproved*quotaterzi)/100 AS SommaBudget FROM TmpRevision" & NomePc
        ' Quotas are percentages, so a row with `budgetapproved` 5000 and `quotaterzi` 20 adds
        ' 1000. These three contribution queries always use `budgetapproved`, whatever the
        ' revision. Only this one rounds with `Math.Round` before formatting.
        rs_2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsNt(rs_2.Fields(0).Value) Then
            Me.TotalePcontribution.Text = FormatNumber(Math.Round(rs_2.Fields(0).Value, 2), 2)
        Else
            Me.TotalePcontribution.Text = FormatNumber(0, 2)
        End If
        rs_2.Close()
        '------------------------
        'calcolo il contribution
        sql = "SELECT Sum(budgetapproved*quotaOng)/100 AS SommaBudget FROM TmpRevision" & NomePc
        rs_2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsNt(rs_2.Fields(0).Value) Then
            Me.TotaleOcontribution.Text = FormatNumber(rs_2.Fields(0).Value, 2)
        Else
            Me.TotaleOcontribution.Text = FormatNumber(0, 2)
        End If
        rs_2.Close()
        '------------------------
        'calcolo il contribution
        sql = "SELECT Sum(budgetapproved*quotaAltri)/100 AS SommaBudget FROM TmpRevision" & NomePc
        ' Same formula with `quotaAltri`. Its result is read back from the text box by the
        ' percentage step below.
        rs_2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsNt(rs_2.Fields(0).Value) Then
            Me.TotaleAltri.Text = FormatNumber(rs_2.Fields(0).Value, 2)
        Else
            Me.TotaleAltri.Text = FormatNumber(0, 2)
        End If
        rs_2.Close()
        '------------------------
        '------------------------
        If Not IsNt(Me.s_budgetapproved.Text) Then
            Me.PercAltri.Text = FormatNumber(0, 4)
            ' Each share is its contribution over the converted budget, times 100, to four
            ' decimals: `TotaleAltri` 1500 over 10000 gives 15.0000. The box is first set to zero
            ' so a zero budget still shows a value.
            If CDbl(Me.s_budgetapproved.Text) <> 0 Then Me.PercAltri.Text = FormatNumber(((CDbl(Me.TotaleAltri.Text) + 0) / (CDbl(Me.s_budgetapproved.Text) + 0)) * 100, 4)
        End If
        '------------------------
        If Not IsNt(Me.s_budgetapproved.Text) Then
            Me.PercOng.Text = FormatNumber(0, 4)
            If CDbl(Me.s_budgetapproved.Text) <> 0 Then Me.PercOng.Text = FormatNumber(((CDbl(Me.TotaleOcontribution.Text) + 0) / (CDbl(Me.s_budgetapproved.Text) + 0)) * 100, 4)
        End If
        '------------------------
        If Not IsNt(Me.s_budgetapproved.Text) Then
            Me.PercPart.Text = FormatNumber(0, 4)
            If CDbl(Me.s_budgetapproved.Text) <> 0 Then Me.PercPart.Text = FormatNumber(((CDbl(Me.TotalePcontribution.Text) + 0) / (CDbl(Me.s_budgetapproved.Text) + 0)) * 100, 4)
        End If
        '-------------------------------
        If IsNt(Me.QuotaAltri.Text) Then
            ' Quota boxes flagged by `IsNt` get a zero text so the `CDbl` calls below always have
            ' a number to parse.
            Me.QuotaAltri.Text = "0,00"
        End If
        If IsNt(Me.QuotaOng.Text) Then
            Me.QuotaOng.Text = "0,00"
        End If
        If IsNt(Me.QuotaTerzi.Text) Then
            Me.QuotaTerzi.Text = "0,00"
        End If
        '-------------------------------
        Me.QuoteTotali.Text = FormatNumber((CDbl(Me.QuotaOng.Text) + 0 + (CDbl(Me.QuotaAltri.Text) + 0) + (CDbl(Me.QuotaTerzi.Text) + 0)), 2)
        '-------------------------------
        Me.QuotaDonor.Text = FormatNumber((100 - (CDbl(Me.QuotaOng.Text) + 0 + (CDbl(Me.QuotaTerzi.Text) + 0) + (CDbl(Me.QuotaAltri.Text) + 0))), 2)
        '--------------------------
        Me.Text85.Text = FormatNumber(i_cont, 2)
        '----------------
        i_cont = 0
        ' With `Resume Next` active, an unhandled error inside `Calcola_Totali_conto` comes back
        ' here and execution continues with the next statement, so it never reaches `errori`.
        On Error Resume Next
        Calcola_Totali_conto()
        ' `Exit Sub` keeps the normal path from falling into the handler below.
        Exit Sub
errori:
        ' Shows the error text and returns, leaving the remaining boxes as they were.
        MsgBox(Err.Description)
        On Error Resume Next
    End Sub
End Class
