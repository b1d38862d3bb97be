' Builds the SQL for a budget report by budget item and account, split into periods, and prepares
' the work tables it uses. StampaBudgetPeriodiUn first makes sure TabellaUn exists and is empty on
' both the cn_temp and cn connections. It then drops and recreates the PreparaStampaBudgetUn view
' on cn, reading from the source table the caller names. The view's amount columns depend on the
' module-level Id_Valuta and on the revision number, and its period columns on the interim count
' and the date array. It then hands off to CreaTabellaStampaUn and InserisciInTabellaUn.
Partial Module QueryMae

    ''' <summary>
    ''' Nome_tabella is placed as raw text in the view's FROM, SELECT and GROUP BY, so it must name
    ''' a table or view that cn can reach. Because N_revisione is ByRef, resetting it to 0 below
    ''' also changes the caller's variable. DateArray(0) is the report start, and DateArray(1) to
    ''' DateArray(N_Interim) are the period dates. Option5 is not read here and is only passed on.
    ''' </summary>
    Sub StampaBudgetPeriodiUn(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef C_Valuta As Double, ByRef Option5 As Boolean)

        'stampa in formato budget item e conto.

L0:

        ' Apri_SCTemp is called before any statement below runs on cn_temp.
        Call Apri_SCTemp()

        ' Errors are ignored from here on, so a CREATE TABLE that fails because TabellaUn already
        ' exists does not stop the run. The existing table is kept and emptied just after.
        On Error Resume Next
        ' Holds twelve slots each for Budget, BudgetRealizzato, BudgetImpegnato and dataPerido,
        ' which caps how many period columns a report can fill.
        sql = "CREATE TABLE [TabellaUn]("
        sql = sql & vbCrLf & " [idautonumber] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " [IDprogetto] [int] NULL,"
        sql = sql & vbCrLf & " [DataInizio] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [datafine] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [idconto] [int] NULL,"
        sql = sql & vbCrLf & " [idValuta] [int] NULL,"
        sql = sql & vbCrLf & " [BudgetItem] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [category] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [idtipoconto] [int] NULL,"
        sql = sql & vbCrLf & " [ContoReport] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [NomeConto] [nvarchar](255) NULL,"
        sql = sql & vbCrLf & " [PContribution] [bit] NOT NULL DEFAULT ('0'),"
        sql = sql & vbCrLf & " [O_Contribution] [bit] NOT NULL DEFAULT ('0'),"
        sql = sql & vbCrLf & " [QuotaOng] [numeric](9, 2) NOT NULL DEFAULT ('0'),"
        sql = sql & vbCrLf & " [QuotaTerzi] [numeric](9, 2) NOT NULL DEFAULT ('0'),"
        sql = sql & vbCrLf & " [QuotaAltri] [numeric](9, 2) NOT NULL DEFAULT ('0'),"

        sql = sql & vbCrLf & " [FirstBudgetApproved] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [revision] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetApproved] [numeric](18, 2) NULL,"


        sql = sql & vbCrLf & " [Budget1] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget2] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget3] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget4] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget5] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget6] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget7] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget8] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget9] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget10] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget11] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [Budget12] [numeric](18, 2) NULL,"

        sql = sql & vbCrLf & " [BudgetRealizzato1] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato2] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato3] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato4] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato5] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato6] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato7] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato8] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato9] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato10] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato11] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato12] [numeric](18, 2) NULL,"

        sql = sql & vbCrLf & " [BudgetImpegnato1] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato2] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato3] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato4] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato5] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato6] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato7] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato8] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato9] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato10] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato11] [numeric](18, 2) NULL,"
        sql = sql & vbCrLf & " [BudgetImpegnato12] [numeric](18, 2) NULL,"

        sql = sql & vbCrLf & " [IdContatto] [int] NOT NULL DEFAULT (0),"

        sql = sql & vbCrLf & " [CostoFornitori] [decimal](18, 2) NOT NULL DEFAULT (0),"

        sql = sql & vbCrLf & " [FornitoriPrecedente] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql = sql & vbCrLf & " [FornitoriIncrementi] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql = sql & vbCrLf & " [FornitoriDecrementi] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql = sql & vbCrLf & " [FornitoriSaldo] [decimal](18, 2) NOT NULL DEFAULT (0),"

        sql = sql & vbCrLf & " [dataPerido1] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido2] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido3] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido4] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido5] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido6] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido7] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido8] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido9] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido10] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido11] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [dataPerido12] [smalldatetime] NULL,"
        sql = sql & vbCrLf & " [BudgetRealizzato] [numeric](18, 2) NULL"
        sql = sql & vbCrLf & " )"
        ' The same DDL runs on both connections, so TabellaUn exists in both databases with the
        ' same layout.
        cn_temp.Execute(sql)
        cn.Execute(sql)

        ' Clears rows from an earlier report on both connections, whether the table was just
        ' created or already there.
        sql = "delete from TabellaUn"
        cn_temp.Execute(sql)
        cn.Execute(sql)


        On Error Resume Next
        ' NomeContabilità falls back to "Partitadoppia" when IsNt reports it.
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"

        ' The view is dropped so the CREATE VIEW below can rebuild it with the current parameters.
        ' If no view exists the error is ignored, because On Error Resume Next is still in effect.
        sql = "drop view PreparaStampaBudgetUn"
        cn.Execute(sql)


        Dim F_ExtraMesi As Integer = F_MesiExtra(Id_Progetto)

        ' Project id, start date, end date and report currency are written into the view as
        ' literal constants. Every row carries them, and they do not need to appear in GROUP BY.
        sql = " CREATE VIEW [PreparaStampaBudgetUn] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "

        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & StringaData(DateArray(0)) & " as DataInizio, "

        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & C_Valuta & " as idValutaReport, "
        sql = sql & Nome_tabella & ".idconto as idConto, "

        ' Because of the left join, BudgetItem is null for accounts whose conti row or type row is
        ' missing.
        sql = sql & vbCrLf & " tipi_di_conto.Category as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"


        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "

        ' 1001: è budget contracted
        If IsNt(Id_Valuta) = True Then Id_Valuta = F_ValutaReport(Id_Progetto)
        ' A missing revision number becomes 0, which selects Case Else below: revision is 0 and
        ' BudgetApproved equals the first approved budget.
        If IsNt(N_revisione) = True Then N_revisione = 0

        ' When Id_Valuta is 1001, FirstBudgetApproved comes from BudgetApproved and revised
        ' amounts are converted with the project rate. Otherwise all figures come from
        ' budgetproposal and the revision columns, with no conversion.
        If Id_Valuta = 1001 Then

            sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved"

            ' For revision N, revision is Revision1 through RevisionN added together, and
            ' BudgetApproved is BudgetRevisedN. Any N outside 1 to 5 falls to Case Else.
            Select Case N_revisione
                Case 1
                    ' The rate enters the SQL as a whole number with no decimal separator:
                    ' Int(rate*1000000), and the result is multiplied back by 1000000. For
                    ' example, a rate of 1.25 gives 1250000, and x/1250000*1000000 equals x/1.25.
                    ' Digits after the sixth decimal of the rate are dropped.
                    sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000" & vbCrLf & ") As revision,"

                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 ) As BudgetApproved  "


                Case 2
                    sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)) / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 As revision,"

                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) as BudgetApproved  "

                Case 3
                    sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3))  / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 as revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) As BudgetApproved  "

                Case 4
                    sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)"
                    sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision4)) / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) as BudgetApproved  "

                Case 5
                    sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                    sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)"
                    sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision4)"
                    sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision5)) / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) as BudgetApproved  "

                Case Else
                    sql = sql & vbCrLf & ",0 As revision,"
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as BudgetApproved"

            End Select

        Else
            ' For other currencies every figure is cast to decimal(18,2). The first approved
            ' figure is always the proposal, and for revision N the summed RevisionK columns run
            ' up to N.
            Select Case N_revisione

                Case 1
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision,"
                    sql = sql & vbCrLf & " cast(sum(" & Nome_tabella & ".BudgetRevised1)  AS decimal(18, 2)) as BudgetApproved  "

                Case 2
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision2))  AS decimal(18, 2)) as revision,"
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetRevised2) AS decimal(18, 2)) as BudgetApproved  "

                Case 3
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) AS decimal(18, 2)) As revision,"
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetRevised3)  AS decimal(18, 2)) As BudgetApproved  "

                Case 4
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4))  AS decimal(18, 2)) as revision,"
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetRevised4)  AS decimal(18, 2))as BudgetApproved  "

                Case 5
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4) + "
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)"
                    sql = sql & vbCrLf & ")  AS decimal(18, 2)) as revision,"
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetRevised5) AS decimal(18, 2)) as BudgetApproved  "

                Case Else
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal) AS decimal(18, 2)) as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", 0 As revision,"
                    sql = sql & vbCrLf & " cast(sum(" & Nome_tabella & ".budgetproposal) AS decimal(18, 2)) as BudgetApproved  "

            End Select
        End If


        ' Every branch above ends its last column without a comma, so this comma separates it from
        ' Budget1.
        sql = sql & vbCrLf & " ,"


        If IsNt(Id_Valuta) = True Then Id_Valuta = F_ValutaReport(Id_Progetto)

        ' Six source column pairs fill the twelve Budget slots in order: _1_k maps to Budget(2k-1)
        ' and _2_k to Budget(2k). For example, budget_2_3 maps to Budget6. The source is the
        ' budget_ columns for currency 1001 and the expenses_ columns otherwise.
        If Id_Valuta = 1001 Then

            sql = sql & vbCrLf & " sum(budget_1_1 "
            sql = sql & vbCrLf & " ) as Budget1,"
            sql = sql & vbCrLf & "sum(budget_2_1 "
            sql = sql & vbCrLf & " ) as Budget2,"

            sql = sql & vbCrLf & "sum(budget_1_2 "
            sql = sql & vbCrLf & " ) as Budget3,"
            sql = sql & vbCrLf & "sum(budget_2_2 "
            sql = sql & vbCrLf & " ) as Budget4,"

            sql = sql & vbCrLf & "sum(budget_1_3 "
            sql = sql & vbCrLf & " ) as Budget5,"
            sql = sql & vbCrLf & "sum(budget_2_3 "
            sql = sql & vbCrLf & " ) as Budget6,"

            sql = sql & vbCrLf & "sum(budget_1_4 "
            sql = sql & vbCrLf & " ) as Budget7,"
            sql = sql & vbCrLf & "sum(budget_2_4 "
            sql = sql & vbCrLf & " ) as Budget8,"

            sql = sql & vbCrLf & "sum(budget_1_5 "
            sql = sql & vbCrLf & " ) as Budget9,"
            sql = sql & vbCrLf & "sum(budget_2_5 "
            sql = sql & vbCrLf & " ) as Budget10 ,"

            sql = sql & vbCrLf & "sum(budget_1_6"
            sql = sql & vbCrLf & " ) as Budget11,"
            sql = sql & vbCrLf & " sum(budget_2_6) as Budget12,"

        Else

            sql = sql & vbCrLf & " sum(expenses_1_1 "
            sql = sql & vbCrLf & " ) as Budget1,"
            sql = sql & vbCrLf & "sum(expenses_2_1 "
            sql = sql & vbCrLf & " ) as Budget2,"

            sql = sql & vbCrLf & "sum(expenses_1_2 "
            sql = sql & vbCrLf & " ) as Budget3,"
            sql = sql & vbCrLf & "sum(expenses_2_2 "
            sql = sql & vbCrLf & " ) as Budget4,"

            sql = sql & vbCrLf & "sum(expenses_1_3 "
            sql = sql & vbCrLf & " ) as Budget5,"
            sql = sql & vbCrLf & "sum(expenses_2_3 "
            sql = sql & vbCrLf & " ) as Budget6,"

            sql = sql & vbCrLf & "sum(expenses_1_4 "
            sql = sql & vbCrLf & " ) as Budget7,"
            sql = sql & vbCrLf & "sum(expenses_2_4 "
            sql = sql & vbCrLf & " ) as Budget8,"

            sql = sql & vbCrLf & "sum(expenses_1_5 "
            sql = sql & vbCrLf & " ) as Budget9,"
            sql = sql & vbCrLf & "sum(expenses_2_5 "
            sql = sql & vbCrLf & " ) as Budget10 ,"

            sql = sql & vbCrLf & "sum(expenses_1_6"
            sql = sql & vbCrLf & " ) as Budget11,"
            sql = sql & vbCrLf & " sum(expenses_2_6) as Budget12,"

        End If


        ' The quota columns are averaged because the view groups many source rows into one per
        ' account. If every row of an account has the same quota, that value is returned
        ' unchanged.
        sql = sql & vbCrLf & " Avg(QuotaOng) as QuotaOng,"
        sql = sql & vbCrLf & " Avg(QuotaTerzi) as QuotaTerzi,"
        sql = sql & vbCrLf & " Avg(QuotaAltri) as QuotaAltri,"


        ' Adds one zero BudgetImpegnato column and one date column per interim period, using
        ' DateArray from index 1, so DateArray needs N_Interim+1 entries. With N_Interim = 3 this
        ' produces BudgetImpegnato1 to 3 and dataPerido1 to 3 from DateArray(1) to DateArray(3).
        ' With 0 it adds nothing. Each column ends with a comma.
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " 0 AS "
            sql = sql & vbCrLf & " BudgetImpegnato" & i + 1 & ", "
            sql = sql & StringaData(DateArray(i + 1)) & " as dataPerido" & i + 1 & ","
        Next

        ' idValuta is the last select column and takes no trailing comma, which closes the list
        ' after the loop's trailing comma.
        sql = sql & Id_Valuta & " as idValuta"


        ' Left joins keep every row of the source table, including accounts with no match in conti
        ' or tipi_di_conto.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left JOIN tipi_di_conto ON "
        sql = sql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"

        ' Every select column that is neither aggregated nor constant must be listed here. A new
        ' column of that kind added to the SELECT needs a matching entry in this list.
        sql = sql & vbCrLf & " GROUP BY "

        sql = sql & vbCrLf & " tipi_di_conto.Category,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"

        sql = sql & Nome_tabella & ".idconto, "

        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto"

        sql = sql & vbCrLf & ")"

        ' From here on, an error is no longer ignored and is raised to the caller.
        On Error GoTo 0
        ' The view is created on cn only, not on cn_temp.
        cn.Execute(sql)

        ' Runs only after CREATE VIEW succeeded, since any error on that statement is raised to
        ' the caller.
        Call CreaTabellaStampaUn()
        Call InserisciInTabellaUn(N_Interim, DateArray, Option5)

    End Sub

End Module
