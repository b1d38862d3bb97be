' Recomputes the FirstBudget and Revisions totals in the conti table from each selected project's
' own budget table, whose name is read from that project's Description column. It first tries to
' create the CercaBudgetZero view, then picks the projects, zeroes NULL columns in each budget
' table that passes VerificaBudgetNome, and writes per-account maxima back to conti. Each of the
' Avvia_Bilanci, Avvio_budget and Avvio_Previsionali forms that is loaded has its progress bar
' advanced once per project. A final pass turns any FirstBudget, Revisions and SpesoEuro still
' NULL into 0, limited to C_Prog when one is given.
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Vero True processes every project, or only C_Prog when IsNt(C_Prog) is False; Vero False
    ''' processes only open projects listed by CercaBudgetZero. C_Prog also limits the closing
    ''' NULL-to-zero updates in both modes.
    ''' </summary>
    Public Sub AggiornaContiValoreBudget(ByVal Vero As Boolean, Optional ByVal C_Prog As Double = Nothing)
        Dim PrimoAnnoBilancio As Integer
        Dim differenza As Integer
        Dim AAA As Double
        Dim SecondoValore As Double
        Dim DefNomeTabellaBudget As String

        ' Errors are ignored only around the view creation, so a CREATE VIEW that fails because
        ' CercaBudgetZero already exists does not stop the run.
        On Error Resume Next
        sql = "CREATE VIEW CercaBudgetZero AS ("
        sql = sql & vbCrLf & "Select IdProgetto"
        sql = sql & vbCrLf & "FROM       conti"
        sql = sql & vbCrLf & "GROUP BY IdProgetto"
        ' The view lists projects with id above 10000001 whose conti rows add up to exactly 0 for
        ' FirstBudget plus Revisions; rows where either column is NULL give a NULL term, which SUM
        ' skips.
        sql = sql & vbCrLf & "HAVING      (SUM(FirstBudget + Revisions) = 0) AND (IdProgetto > 10000001)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' From here any error shows its message, and Resume Next continues with the following
        ' statement, so a failing UPDATE on one budget table does not stop the remaining tables or
        ' projects.
        On Error GoTo DaiErrore

        'devo controllare se la data di bilancio è oggi altrimenti lo devo cambiare automaticamente

        PrimoAnnoBilancio = Year(F_DataBilancio)
        differenza = Year(Today) - PrimoAnnoBilancio

        ' Adding the difference back makes PrimoAnnoBilancio equal Year(Today), whatever year
        ' F_DataBilancio holds.
        PrimoAnnoBilancio = PrimoAnnoBilancio + differenza

        If Vero = True Then
            sql = "select * from progetti "
            If IsNt(C_Prog) = False Then
                sql = sql & vbCrLf & "  where id =" & C_Prog
            End If
        Else
            sql = "select * from progetti "
            sql = sql & vbCrLf & " where (progetti.chiuso = 0 or progetti.chiuso is null) "

            ' The view is evaluated when this query runs, so the project list reflects conti
            ' values from before this sub updates them.
            sql = sql & vbCrLf & " AND EXISTS (Select idprogetto from CercaBudgetZero where idprogetto=Progetti.id)"
            sql = sql & vbCrLf & "order by titolobreve,Id"
        End If
        ' The keyset cursor gives a RecordCount that the progress step below can divide by.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If IsLd("Avvia_Bilanci") = True Then
            AAA = 0
            SecondoValore = 0
            rrcd0.MoveLast()
            ' AAA is the progress step per project: with Maximum 100 and 40 records it is 2.5, so
            ' the bar reaches 100 after the 40th project. MoveLast is called first so that the
            ' count covers every record, and MoveFirst then rewinds for the loop.
            AAA = Avvia_Bilanci.ProgressBar1.Maximum / rrcd0.RecordCount
            Avvia_Bilanci.ProgressBar1.Visible = True
            rrcd0.MoveFirst()
        End If

        If IsLd("Avvio_budget") = True Then
            AAA = 0
            SecondoValore = 0
            rrcd0.MoveLast()
            AAA = Avvio_budget.ProgressBar1.Maximum / rrcd0.RecordCount
            Avvio_budget.ProgressBar1.Visible = True
            rrcd0.MoveFirst()
        End If
        If IsLd("Avvio_Previsionali") = True Then
            AAA = 0
            SecondoValore = 0
            rrcd0.MoveLast()
            ' Label8 is set after MoveLast, so it shows the titolobreve of the last project in the
            ' list.
            AAA = Avvio_Previsionali.ProgressBar3.Maximum / rrcd0.RecordCount
            Avvio_Previsionali.ProgressBar3.Visible = True
            Avvio_Previsionali.Label8.Text = rrcd0!Titolobreve
            Avvio_Previsionali.Label8.Refresh()
            Avvio_Previsionali.ProgressBar3.Visible = True
            rrcd0.MoveFirst()
        End If

        Do While rrcd0.EOF = False


            Dim XXX As Double
            XXX = rrcd0!ID
            ' Each project's Description names its own budget table. When VerificaBudgetNome
            ' returns False, the project only advances the progress bars.
            DefNomeTabellaBudget = rrcd0!Description

            'Prima Verifico se esiste il nome tabella altrimenti lo salto
            If VerificaBudgetNome(DefNomeTabellaBudget) = True Then
                'qua devo predisporre a 0 tutti i campi che sono messi a null
                'ad es expense_1_1 etc

                sql = "UPDATE  " & DefNomeTabellaBudget & " set BudgetApproved=0 where  BudgetApproved is NULL"
                ' NULLs are zeroed first because any SQL arithmetic with a NULL operand yields
                ' NULL. A single NULL revision would make Revision1+...+Revision5 NULL for that
                ' row, and MAX would skip the row.
                cn.Execute(sql)

                sql = "UPDATE  " & DefNomeTabellaBudget & " set Revision1=0 where  Revision1 is NULL"
                cn.Execute(sql)

                sql = "UPDATE  " & DefNomeTabellaBudget & " set Revision2=0 where  Revision2 is NULL"
                cn.Execute(sql)

                sql = "UPDATE  " & DefNomeTabellaBudget & " set Revision3=0 where  Revision3 is NULL"
                cn.Execute(sql)

                sql = "UPDATE  " & DefNomeTabellaBudget & " set Revision4=0 where  Revision4 is NULL"
                cn.Execute(sql)

                sql = "UPDATE  " & DefNomeTabellaBudget & " set Revision5=0 where  Revision5 is NULL"
                cn.Execute(sql)

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  IDConto=0 where IDConto IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  IDValuta=0 where IDValuta IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  IDTipoConto=0 where IDTipoConto IS NULL")


                ' The Expenses, euroexpenses and Budget columns are zeroed in pairs _1_n and _2_n,
                ' with n running from 1 to 6.
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_1_1=0 where Expenses_1_1 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_2_1=0 where Expenses_2_1 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_1_2=0 where Expenses_1_2 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_2_2=0 where Expenses_2_2 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_1_3=0 where Expenses_1_3 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_2_3=0 where Expenses_2_3 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_1_4=0 where Expenses_1_4 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_2_4=0 where Expenses_2_4 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_1_5=0 where Expenses_1_5 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_2_5=0 where Expenses_2_5 IS NULL")


                'EuroExpenses
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_1_1=0 where euroexpenses_1_1 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_2_1=0 where euroexpenses_2_1 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_1_2=0 where euroexpenses_1_2 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_2_2=0 where euroexpenses_2_2 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_1_3=0 where euroexpenses_1_3 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_2_3=0 where euroexpenses_2_3 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_1_4=0 where euroexpenses_1_4 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_2_4=0 where euroexpenses_2_4 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_1_5=0 where euroexpenses_1_5 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_2_5=0 where euroexpenses_2_5 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_1_1=0 where Budget_1_1 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_2_1=0 where Budget_2_1 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_1_2=0 where Budget_1_2 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_2_2=0 where Budget_2_2 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_1_3=0 where Budget_1_3 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_2_3=0 where Budget_2_3 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_1_4=0 where Budget_1_4 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_2_4=0 where Budget_2_4 IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_1_5=0 where Budget_1_5 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_2_5=0 where Budget_2_5 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budgetapproved=0 where Budgetapproved IS NULL")


                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budgetproposal=0 where Budgetproposal IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Revision1=0 where Revision1 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Revision2=0 where Revision2 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Revision3=0 where Revision3 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Revision4=0 where Revision4 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Revision5=0 where Revision5 IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  BudgetRevised1=0 where BudgetRevised1 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  BudgetRevised2=0 where BudgetRevised2 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  BudgetRevised3=0 where BudgetRevised3 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  BudgetRevised4=0 where BudgetRevised4 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  BudgetRevised5=0 where BudgetRevised5 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  PContribution=0 where PContribution IS NULL")

                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_1_6=0 where Expenses_1_6 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Expenses_2_6=0 where Expenses_2_6 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_1_6=0 where euroexpenses_1_6 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  euroexpenses_2_6=0 where euroexpenses_2_6 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_1_6=0 where Budget_1_6 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  Budget_2_6=0 where Budget_2_6 IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  O_Contribution=0 where O_Contribution IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  QuotaTerzi=0 where QuotaTerzi IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  QuotaOng=0 where QuotaOng IS NULL")
                cn.Execute("Update " & DefNomeTabellaBudget & " Set  QuotaAltri=0 where QuotaAltri IS NULL")


                Dim IDValutaReport As Double
                ' IdValutaReport 1001 takes budgetapproved as the source; any other value takes
                ' budgetproposal.
                IDValutaReport = rrcd0!IdValutaReport
                sql = "UPDATE conti "
                sql = sql & "SET FirstBudget = (Select "
                If IDValutaReport = 1001 Then
                    sql = sql & " MAX(budgetapproved) "
                Else
                    sql = sql & " MAX(budgetproposal) "
                End If
                sql = sql & "  As Massimo FROM " & DefNomeTabellaBudget & "  "
                ' The subquery is correlated on idconto, so each conti row of project XXX takes
                ' the largest value among the budget-table rows with its idconto; rows holding 100
                ' and 250 give 250. The HAVING clause makes the subquery return no row when
                ' nothing matches, which leaves FirstBudget NULL until the zeroing after the loop.
                sql = sql & "where  idconto = conti.idconto HAVING not  "
                If IDValutaReport = 1001 Then
                    sql = sql & " MAX(budgetapproved) "
                Else
                    sql = sql & " MAX(budgetproposal) "
                End If
                sql = sql & "   is null ) where idprogetto =" & XXX
                cn.Execute(sql)


                sql = "UPDATE conti "
                ' Revisions takes the largest per-row total of the five revisions. A row with 10,
                ' 0, 5, 0 and 0 totals 15, and if another row totals 20, Revisions becomes 20.
                sql = sql & "SET Revisions = (Select Max(Revision1+Revision2+Revision3+Revision4+Revision5) as massimo "
                sql = sql & "FROM " & DefNomeTabellaBudget & "  "
                sql = sql & "where  idconto = conti.idconto having not Max(Revision1+Revision2+Revision3+Revision4+Revision5) is NULL) where idprogetto =" & XXX
                cn.Execute(sql)
            End If
            If IsLd("Avvio_budget") = True Then
                ' SecondoValore adds AAA once per project and is capped at Maximum because the
                ' fractional step can accumulate past the bar's limit, and a ProgressBar rejects a
                ' Value above Maximum.
                SecondoValore = SecondoValore + AAA
                If SecondoValore > Avvio_budget.ProgressBar1.Maximum Then
                    SecondoValore = Avvio_budget.ProgressBar1.Maximum
                End If
                ' Assigning the Double to the integer Value property rounds it, so the bar moves
                ' in whole units even when AAA is fractional.
                Avvio_budget.ProgressBar1.Value = SecondoValore

            End If

            If IsLd("Avvia_Bilanci") = True Then
                ' SecondoValore is one accumulator for all three forms, and each loaded form's
                ' block adds AAA to it on every pass.
                SecondoValore = SecondoValore + AAA
                If SecondoValore > Avvia_Bilanci.ProgressBar1.Maximum Then
                    SecondoValore = Avvia_Bilanci.ProgressBar1.Maximum
                End If
                Avvia_Bilanci.ProgressBar1.Value = SecondoValore

            End If
            If IsLd("Avvio_Previsionali") = True Then
                SecondoValore = SecondoValore + AAA
                If SecondoValore > Avvio_Previsionali.ProgressBar3.Maximum Then
                    SecondoValore = Avvio_Previsionali.ProgressBar3.Maximum
                End If
                Avvio_Previsionali.ProgressBar3.Value = SecondoValore

            End If

            ' Moving on only after the progress update keeps one step per project, whether or not
            ' its budget table was processed.
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        '---------------------------------------------------------------------------------------
        'forzo a zero tutto cio' che è stato male aggiornato cioe' a NULL
        '---------------------------------------------------------------------------------------
        sql = "UPDATE conti SET Revisions = 0 where  Revisions is null "
        If IsNt(C_Prog) = False Then
            sql = sql & vbCrLf & "  AND idProgetto =" & C_Prog
        End If
        cn.Execute(sql)

        sql = "UPDATE conti SET FirstBudget = 0 where  FirstBudget is null "
        If IsNt(C_Prog) = False Then
            sql = sql & vbCrLf & "  AND idProgetto =" & C_Prog
        End If
        cn.Execute(sql)

        If IsLd("Avvio_budget") = True Then
            ' Bars are hidden only after the closing updates have been sent, so a visible bar
            ' means the run is still in progress.
            Avvio_budget.ProgressBar1.Visible = False
        End If

        If IsLd("Avvia_Bilanci") = True Then
            Avvia_Bilanci.ProgressBar1.Visible = False
        End If

        sql = "update conti Set SpesoEuro =0 where SpesoEuro IS NULL"
        ' SpesoEuro is not written in the loop; only its NULLs are replaced here, limited by
        ' C_Prog in the same way as the two updates above.
        If IsNt(C_Prog) = False Then
            sql = sql & vbCrLf & "  AND idProgetto =" & C_Prog
        End If
        EseguiSqlComm(sql)
        ' Exit Sub keeps the normal path from falling into the handler below.
        Exit Sub
DaiErrore:
        ' Resume Next restarts at the statement after the one that failed, so the sub goes on
        ' after the message. For example, an empty project list makes MoveLast fail, the message
        ' appears, and the run continues.
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Module
