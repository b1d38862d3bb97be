' Builds a budget-versus-spending report for the current project on the Excel sheet BudgetAICS.
' One long SQL statement, held in the shared sql variable, lists each project account with its
' budget, 20 Res/Speso column pairs and the spending between the two dates. Heading rows from the
' budget titles are merged into the same list. The field names go to row 1 and the rows start at
' A2, and Excel subtotals are then added per budget item. Two overall budget totals are written to
' BE1 and BF1, and the Res/Speso pairs beyond the count from F_NrRes are deleted.
Imports ADODB
Imports Microsoft.Office.Interop.Excel
Partial Module FunzioniXlsBudget
    Public Sub ExpAics(ByRef DataInizio As Date, ByRef DataFine As Date)
        ' Nothing is exported when V_vellalor is set.
        If V_vellalor Then Exit Sub
        MyXl.Application.Visible = True
        sql = ""

        ' NrRes is not used by the query, which always builds 20 pairs; it only decides at the end
        ' how many pairs stay on the sheet.
        Dim NrRes As Integer = FunzioniBudget.F_NrRes(Id_Progetto)

        sql = "SELECT    "
        sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
        sql = sql & vbCrLf & ", CONTI.Contoreport"
        sql = sql & vbCrLf & ", CONTI.NomeConto"
        sql = sql & vbCrLf & ", CASE WHEN CDiretto = 1 THEN 'S' ELSE '' END as CDiretto "
        sql = sql & vbCrLf & ", Conti.Quant "
        sql = sql & vbCrLf & ", Conti.Price"
        sql = sql & vbCrLf & ", CONTI.FirstBudget+ CONTI.Revisions as Budget"

        ' Each pass adds ResN from ContiRes and SpesoN, a correlated sum for the outer ContiRes
        ' account, so the 20 passes fill result columns 8 to 47.
        For i = 1 To 20
            sql = sql & vbCrLf & ", Res" & i
            sql = sql & vbCrLf & ", (Select Sum(DareRendiconto-AvereRendiconto)"
            sql = sql & vbCrLf & "          FROM Partitadoppia AS P" & i
            sql = sql & vbCrLf & "          Where NrRes = " & i
            sql = sql & vbCrLf & "          AND (IdConto = ContiRes.idConto)"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " DataReport "
            sql = sql & vbCrLf & "  between " & StringaData(DataInizio)
            sql = sql & vbCrLf & " and " & StringaData(DataFine)
            ' A line is skipped when its whole transaction, matched on NumeroTransazione and
            ' idsede, has any line on the account from Id_contoChiusuraE, so closing entries never
            ' count as spending.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione =  P" & i & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P" & i & ".idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & "          ) AS Speso" & i
        Next

        sql = sql & vbCrLf & ", OtherRes"
        sql = sql & vbCrLf & ", (Select Sum(DareRendiconto-AvereRendiconto)"
        sql = sql & vbCrLf & "          FROM Partitadoppia PA"
        ' Takes lines with NrRes below 1. A null NrRes makes the test unknown, so that line
        ' is left out.
        sql = sql & vbCrLf & "          Where NOT NrRes >= 1"
        sql = sql & vbCrLf & "          AND (IdConto = ContiRes.idConto)"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " DataReport "
        sql = sql & vbCrLf & "  between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PA.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PA.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "          ) AS SpesoAltro"
        ' Diff is the budget minus every Res column and OtherRes, e.g. budget 1000, Res1 300, Res2
        ' 200, OtherRes 100 and the rest 0 gives 400; a NULL in any of them makes Diff NULL.
        sql = sql & vbCrLf & ", CONTI.FirstBudget+ CONTI.Revisions"
        For i = 1 To 20
            sql = sql & vbCrLf & "-Res" & i
        Next
        sql = sql & vbCrLf & "- OtherRes AS Diff"
        ' SpesoTotale has no NrRes test, so it also counts lines whose NrRes is NULL or above 20,
        ' which no SpesoN or SpesoAltro column holds.
        sql = sql & vbCrLf & ", (Select Sum(DareRendiconto-AvereRendiconto)"
        sql = sql & vbCrLf & "          FROM Partitadoppia PT"
        sql = sql & vbCrLf & "          Where "
        sql = sql & vbCrLf & "          (IdConto = ContiRes.idConto)"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " DataReport "
        sql = sql & vbCrLf & "  between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM Partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PT.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PT.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & "          ) AS SpesoTotale"
        sql = sql & vbCrLf & ", Partner "
        sql = sql & vbCrLf & ", NrAtt"

        sql = sql & vbCrLf & "  FROM      "
        sql = sql & vbCrLf & "  ContiRes INNER JOIN CONTI ON Conti.idconto= ContiRes.idconto "
        sql = sql & vbCrLf & "  INNER JOIN CONTITitoli ON Conti.idTitolo= CONTITitoli.idTitolo "
        sql = sql & vbCrLf & "  WHERE     ("
        sql = sql & vbCrLf & " Conti.IdProgetto = " & Id_Progetto
        ' Stringa_UnioneC is appended after the project test and before the closing parenthesis,
        ' so it becomes part of that filter.
        If If(S_Unione, True, False) Then
            sql = sql & Stringa_UnioneC
        End If
        sql = sql & vbCrLf & " )  "
        ' The heading rows come from ContiTitoli, with every amount set to zero, so they add
        ' nothing to the subtotals.
        sql = sql & vbCrLf & "  UNION SELECT"
        sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
        sql = sql & vbCrLf & ", contiTitoli.T1 AS ContoReport"
        sql = sql & vbCrLf & ", contiTitoli.DT1 AS NomeConto"
        ' This unnamed column lines up with CDiretto by position; a UNION takes its column names
        ' from the first SELECT, and it also drops duplicate rows.
        sql = sql & vbCrLf & ", '' "
        sql = sql & vbCrLf & ", 0 as Quant "
        sql = sql & vbCrLf & ", 0 as Price"
        sql = sql & vbCrLf & ", 0 AS Budget"
        For i = 1 To 20
            sql = sql & vbCrLf & ", 0 as Res" & i
            sql = sql & vbCrLf & ", 0 AS Speso" & i
        Next
        sql = sql & vbCrLf & ", 0 as OtherRes"
        sql = sql & vbCrLf & ", 0 AS SpesoAltro"
        sql = sql & vbCrLf & ", 0 AS Diff"
        sql = sql & vbCrLf & ", 0 AS SpesoTotale"
        sql = sql & vbCrLf & ", '' as Partner "
        sql = sql & vbCrLf & ", 0 NrAtt"
        sql = sql & vbCrLf & "  FROM CONTITitoli  "
        sql = sql & vbCrLf & "  WHERE     ("
        sql = sql & vbCrLf & "  contiTitoli.IdProgetto = " & Id_Progetto
        If If(S_Unione, True, False) Then
            sql = sql & Stringa_UnioneT
        End If
        sql = sql & vbCrLf & ")  "
        ' A T1 heading row is added only for titles where T1 is set; the T2 block below follows
        ' the same rule.
        sql = sql & vbCrLf & "  AND NOT  contiTitoli.T1 IS NULL "
        sql = sql & vbCrLf & " UNION SELECT"
        sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
        sql = sql & vbCrLf & ", contiTitoli.T2 AS ContoReport"
        sql = sql & vbCrLf & ", contiTitoli.DT2 AS NomeConto"
        sql = sql & vbCrLf & ", '' "
        sql = sql & vbCrLf & ", 0 as Quant "
        sql = sql & vbCrLf & ", 0 as Price"
        sql = sql & vbCrLf & ", 0 AS Budget"
        For i = 1 To 20
            sql = sql & vbCrLf & ", 0 as Res" & i
            sql = sql & vbCrLf & ", 0 AS Speso" & i
        Next
        sql = sql & vbCrLf & ", 0 as OtherRes"
        sql = sql & vbCrLf & ", 0 AS SpesoAltro"
        sql = sql & vbCrLf & ", 0 AS Diff"
        sql = sql & vbCrLf & ", 0 AS SpesoTotale"
        sql = sql & vbCrLf & ", '' as Partner "
        sql = sql & vbCrLf & ", 0 NrAtt"
        sql = sql & vbCrLf & "  FROM CONTITitoli  "
        sql = sql & vbCrLf & "  WHERE     ("
        sql = sql & vbCrLf & "  contiTitoli.IdProgetto = " & Id_Progetto
        If If(S_Unione, True, False) Then
            sql = sql & Stringa_UnioneT
        End If
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & "  AND NOT  contiTitoli.T2 IS NULL "
        sql = sql & vbCrLf & " UNION SELECT"
        sql = sql & vbCrLf & " contiTitoli.BudgetItem AS BudgetItem"
        ' This third heading uses the budget item code itself as ContoReport and the title as its
        ' name.
        sql = sql & vbCrLf & ", contiTitoli.BudgetItem AS ContoReport"
        sql = sql & vbCrLf & ", contiTitoli.Titolo AS NomeConto"
        sql = sql & vbCrLf & ", '' "
        sql = sql & vbCrLf & ", 0 as Quant "
        sql = sql & vbCrLf & ", 0 as Price"
        sql = sql & vbCrLf & ", 0 AS Budget"
        For i = 1 To 20
            sql = sql & vbCrLf & ", 0 as Res" & i
            sql = sql & vbCrLf & ", 0 AS Speso" & i
        Next
        sql = sql & vbCrLf & ", 0 as OtherRes"
        sql = sql & vbCrLf & ", 0 AS SpesoAltro"
        sql = sql & vbCrLf & ", 0 AS Diff"
        sql = sql & vbCrLf & ", 0 AS SpesoTotale"
        sql = sql & vbCrLf & ", '' as Partner "
        sql = sql & vbCrLf & ", 0 NrAtt"
        sql = sql & vbCrLf & "  FROM CONTITitoli  "
        sql = sql & vbCrLf & "  WHERE (contiTitoli.IdProgetto = " & Id_Progetto
        If If(S_Unione, True, False) Then
            sql = sql & Stringa_UnioneT
        End If
        sql = sql & vbCrLf & ")  "
        ' Sorting on BudgetItem then ContoReport places each heading row among the accounts of its
        ' budget item, which the subtotal grouping on column 1 needs.
        sql = sql & vbCrLf & "  ORDER BY BudgetItem, Contoreport"
        FocusSheet("BudgetAICS")

        ' This handler covers only the header step, because On Error Resume Next below replaces it
        ' for the rest of the method.
        On Error GoTo L0
        With rrcd1
            ' The recordset is opened here only to read its field names into row 1; the rows
            ' themselves are written by ExportRsetInXls from A2.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            For i = 0 To .Fields.Count - 1
                MyXl.Application.Cells(1, i + 1).Value = .Fields(i).Name
            Next
            .Close()
        End With
        Dim Str As String
        On Error Resume Next
        Str = sql
        ExportRsetInXls("A2", Str)
        ' BA is column 53, matching the 53 fields: 7 leading, 40 Res/Speso and 6 trailing; the
        ' range ends at row N_RigheRset + 2.
        ApriDbSede.Stringa = "A1:BA" & (N_RigheRset + 2)

        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()
        Dim array1 As Integer()
        ' Subtotals are applied only when IsNt returns False for N_RigheRset.
        If Not IsNt(N_RigheRset) Then
            MyXl.Application(ApriDbSede.Stringa).Select()
            ' Columns 7 to 51 are Budget through SpesoTotale; the text columns and Partner and
            ' NrAtt are left out of the sums.
            array1 = {7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47, 48, 49, 50, 51}
            ' Grouping on column 1 adds a sum row after each budget item, a page break between
            ' items and a grand total at the bottom.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=XlConsolidationFunction.xlSum, TotalList:=array1, Replace:=False, PageBreaks:=True, SummaryBelowData:=True)
        End If
        ' BE1 gets the budget of every project account, with no ContiRes join.
        sql = "SELECT    "
        sql = sql & vbCrLf & "  SUM(CONTI.FirstBudget+ CONTI.Revisions) as Budget"
        sql = sql & vbCrLf & "  FROM      "
        sql = sql & vbCrLf & "  CONTI "
        sql = sql & vbCrLf & "  WHERE     ("
        sql = sql & vbCrLf & " Conti.IdProgetto = " & Id_Progetto
        If If(S_Unione, True, False) Then
            sql = sql & Stringa_UnioneC
        End If
        sql = sql & vbCrLf & " )  "
        ExportRsetInXls("BE1", sql)

        ' BF1 gets the budget of direct-cost accounts only, and only those that have a ContiRes
        ' row.
        sql = "SELECT    "
        sql = sql & vbCrLf & "  SUM(CONTI.FirstBudget+ CONTI.Revisions) as Budget"
        sql = sql & vbCrLf & "  FROM      "
        sql = sql & vbCrLf & "  ContiRes INNER JOIN CONTI ON Conti.idconto= ContiRes.idconto "
        sql = sql & vbCrLf & "  WHERE     ("
        sql = sql & vbCrLf & " Conti.IdProgetto = " & Id_Progetto
        If If(S_Unione, True, False) Then
            sql = sql & Stringa_UnioneC
        End If
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & "  AND (CDiretto =1)  "
        ExportRsetInXls("BF1", sql)

        ' The first unused column follows the last kept pair, e.g. NrRes 3 gives 7 + 6 + 1 = 14,
        ' so columns 14 to 47 go; with 20 or more pairs the result is 48 or more and nothing is
        ' deleted.
        Dim Colonna As Integer = 7 + NrRes * 2 + 1
        If Colonna < 47 Then
            Dim Colonne As String = Lettera(Colonna)
            Colonne = Colonne & ":"
            Colonne = Colonne & Lettera(47)
            ' Whole columns are deleted, so OtherRes, the subtotals and the BE1 and BF1 totals all
            ' move left by the same count.
            xlSheet.Columns(Colonne).Select()
            MyXl.Selection.Delete(Shift:=XlDirection.xlToLeft)
        End If

        MyXl.Application.Visible = False
        Exit Sub
' The handler shows the error, saves the failing SQL through SalvaInTxtComando and resumes after
' the statement that failed.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
