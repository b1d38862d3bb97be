' Builds the data for a budget revision report and reads a project's extra months.
' StampaBudgetRevision drops and recreates the SQL view PreparaStampaBudgetRevised over a table
' named by the caller, joined to conti and ContiTitoli and grouped per account. It fills the view
' from module-level state (cn, sql, Id_Progetto, Id_Valuta, ArrDate) as well as its arguments.
' F_MesiExtra reads one project row through the same connection.
Imports ADODB

Partial Module StampaRicevuta


    Public Sub StampaBudgetRevision(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As DateTime, ByRef DataFine As Date)

        ' Errors are ignored here so the drop does not stop the rebuild when the view does not
        ' exist yet, since CREATE VIEW would fail if the old view were still there.
        On Error Resume Next

        sql = "drop view PreparaStampaBudgetRevised"
        cn.Execute(sql)
        ' A null Id_Valuta is set to 1001 in the shared variable itself, so later code also sees
        ' 1001.
        If IsNt(Id_Valuta) Then
            Id_Valuta = 1001
        End If

        sql = " CREATE VIEW [PreparaStampaBudgetRevised] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "

        ' Project and currency ids are written as literals, so every row of the view carries the
        ' same constant values.
        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & Id_Valuta & " as idValutaReport, "

        ' Only DateArray(0) is read. The Data0–Data17 columns below come from ArrDate, not from
        ' DateArray.
        sql = sql & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "

        ' Nome_tabella is pasted into the SQL text as is, so it must be a valid table name or
        ' alias.
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "

        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "
        sql = sql & Nome_tabella & ".idValuta, "

        ' For currency 1001 the approved budget is summed as stored, while each revision and
        ' revised budget is converted with the project rate.
        If Id_Valuta = 1001 Then
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetApproved) AS BudgetApproved, "
            ' The rate is truncated to six decimals and written as an integer. For a rate of
            ' 1.2345678, Int gives 1234567, so the SQL is Revision1 / 1234567*1000000. That
            ' evaluates left to right as Revision1 divided by 1.234567. F_TassoBudget is called
            ' once for each of the ten columns.
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision1 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS Revision1,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised1 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS BudgetRevised1, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision2 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS Revision2,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised2 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS BudgetRevised2, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision3 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS Revision3,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised3 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS BudgetRevised3, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision4 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS Revision4,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised4 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS BudgetRevised4, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision5 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS Revision5,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised5 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) aS BudgetRevised5 "
            sql = sql & vbCrLf & ","

            ' N_revisione becomes a constant column. It does not choose which revision columns are
            ' summed.
            sql = sql & N_revisione & " as Revisione"

            ' Each budget_a_b column maps to Budget(2b-2+a): budget_1_1 gives 1, budget_2_1 gives
            ' 2, budget_1_2 gives 3, and so on up to budget_2_6 giving 12. Each sum is cast to
            ' decimal(18,2).
            sql = sql & vbCrLf & " ,cast( sum(budget_1_1 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2))as Budget1"
            sql = sql & vbCrLf & ",cast(sum(budget_2_1 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget2"
            sql = sql & vbCrLf & ",cast(sum(budget_1_2 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget3"
            sql = sql & vbCrLf & ",cast(sum(budget_2_2 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget4"

            sql = sql & vbCrLf & ",cast(sum(budget_1_3 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget5"
            sql = sql & vbCrLf & ",cast(sum(budget_2_3 "
            sql = sql & vbCrLf & " ) AS decimal(18, 2)) as Budget6"
            sql = sql & vbCrLf & ",cast(sum(budget_1_4 "
            sql = sql & vbCrLf & " ) AS decimal(18, 2)) as Budget7"
            sql = sql & vbCrLf & ",cast(sum(budget_2_4 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2))as Budget8"

            sql = sql & vbCrLf & ",cast(sum(budget_1_5 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget9"
            sql = sql & vbCrLf & ",cast(sum(budget_2_5 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2))as Budget10 "

            sql = sql & vbCrLf & ",cast(sum(budget_1_6"
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget11"
            sql = sql & vbCrLf & ", cast(sum(budget_2_6)  AS decimal(18, 2)) as Budget12"


            ' Exactly 18 date literals Data0..Data17 are added, so ArrDate needs indices 0 to 17.
            For i = 0 To 17
                sql = sql & vbCrLf & ", " & StringaData(ArrDate(i)) & " as Data" & i
            Next
        Else
            ' For other currencies, BudgetProposal fills the BudgetApproved column and the
            ' revisions are summed without conversion.
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetProposal) As BudgetApproved,"
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision1) As Revision1,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised1) As BudgetRevised1, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision2) As Revision2,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised2) As BudgetRevised2, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision3) As Revision3,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised3) As BudgetRevised3, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision4) As Revision4,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised4) As BudgetRevised4, "
            sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision5) As Revision5,"
            sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised5) As BudgetRevised5, "

            sql = sql & N_revisione & " as Revisione"

            ' The expenses_* columns are exposed under the same names, Budget1 to Budget12. Both
            ' branches therefore give the view identical column names.
            sql = sql & vbCrLf & " ,cast( sum(expenses_1_1 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2))as Budget1"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_1 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget2"
            sql = sql & vbCrLf & ",cast(sum(expenses_1_2 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget3"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_2 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget4"

            sql = sql & vbCrLf & ",cast(sum(expenses_1_3 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget5"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_3 "
            sql = sql & vbCrLf & " ) AS decimal(18, 2)) as Budget6"
            sql = sql & vbCrLf & ",cast(sum(expenses_1_4 "
            sql = sql & vbCrLf & " ) AS decimal(18, 2)) as Budget7"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_4 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2))as Budget8"

            sql = sql & vbCrLf & ",cast(sum(expenses_1_5 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget9"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_5 "
            sql = sql & vbCrLf & " )  AS decimal(18, 2))as Budget10 "

            sql = sql & vbCrLf & ",cast(sum(expenses_1_6"
            sql = sql & vbCrLf & " )  AS decimal(18, 2)) as Budget11"
            sql = sql & vbCrLf & ", cast(sum(expenses_2_6)  AS decimal(18, 2)) as Budget12"


            For i = 0 To 17
                sql = sql & vbCrLf & ", " & StringaData(ArrDate(i)) & " as Data" & i
            Next
        End If

        ' The LEFT JOINs keep table rows that have no matching account or title. Their conti and
        ' ContiTitoli fields come out as null and group together.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "

        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"

        sql = sql & vbCrLf & " LEFT JOIN ContiTitoli  ON  Conti.IdTitolo = ContiTitoli.IdTitolo"

        ' Every non-aggregated, non-literal column selected above must also be listed here. A
        ' column added to the SELECT without being added here makes the CREATE fail.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & Nome_tabella & ".idValuta, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "

        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "


        ' From here an error jumps to errore, whose Resume Next continues at Exit Sub. A failed
        ' CREATE therefore leaves no view and gives no report.
        On Error GoTo errore

        cn.Execute(sql)
        Exit Sub
errore:
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns 0 when the id is null, when no project row matches, or when mesiExtra is null.
    ''' Otherwise it returns mesiExtra converted to Integer.
    ''' </summary>
    Public Function F_MesiExtra(ByRef C_Progetto As Double) As Integer
        Dim Rs As New ADODB.Recordset
        F_MesiExtra = 0
        If IsNt(C_Progetto) Then
        Else
            With Rs
                ' The id is concatenated into the query as a number literal.
                sql = " select * from progetti where id = " & C_Progetto
                ' A read-only keyset cursor is opened. Only the first row's mesiExtra is read
                ' before the recordset is closed.
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                If Not .EOF AndAlso Not IsNt(.Fields("mesiExtra").Value) Then F_MesiExtra = CInt(.Fields("mesiExtra").Value)
                .Close()
            End With
        End If
    End Function
End Module
