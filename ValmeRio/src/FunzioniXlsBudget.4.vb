' Builds a budget-versus-expenses worksheet in Excel through Interop for one reporting period. The
' report routine formats the target sheet, writes period dates into header row 6, and builds a SQL
' query per account. That query returns the budget, cumulative revisions, current spending and
' non-eligible amounts. The result is exported starting at A9, and Excel subtotals are added,
' grouped by the first column. Both routines work on module-level fields: counters, the row and
' column arrays, MyXl, sql and N_RigheRset. Azzera clears them back to zero and empty strings.
Imports Microsoft.Office.Interop.Excel

Imports Microsoft.Office.Interop

Partial Module FunzioniXlsBudget

    ''' <summary>
    ''' Resets the shared counters, stored strings and index arrays so a new pass starts from a
    ''' clean state; arrayColonne is cleared for indexes 0 to 20, the row arrays for 0 to 100 and
    ''' arrayLivelli for 0 to 3.
    ''' </summary>
    Private Sub Azzera()

        Colonne1 = 0
        Riga_InizioA = 0

        Riga_InizioB = 0
        Riga_InizioC = 0
        memoria_a = ""
        memoria_b = ""
        memoria_c = ""
        ContaLivelli = 0
        LivelloN = 0

        Residuo = 0
        i = 0
        numero = ""

        rrD = 0
        For rrD = 0 To 20
            arrayColonne(rrD) = 0
        Next
        For rrD = 0 To 100
            arrayRighe(rrD) = 0
            arrayRigheA(rrD) = 0
            arrayRigheB(rrD) = 0
            arrayRigheC(rrD) = 0
            arrayRigheD(rrD) = 0
        Next rrD
        rrD = 0

        For i = 0 To 3
            arrayLivelli(i) = 0
        Next
        For i = 0 To 20
            arrayColonne(i) = 0
        Next
        For i = 0 To 100
            arrayRigheA(i) = 0
        Next
        For i = 0 To 100
            arrayRigheB(i) = 0
        Next
        For i = 0 To 100
            arrayRighe(i) = 0
        Next

        rr = 0
        rrB = 0
        N = 0
        i = 0
        Rig = 0
        Col = 0
        Passi = 0
        Passo_attuale = 0

    End Sub

    ''' <summary>
    ''' Fills the sheet named in NomeTabella using N_revisione, Id_Valuta and NomeTabellaBdg from
    ''' module state; DateArray must hold index 17, index 11 plus the revision number, and N_Interim
    ''' minus 1 and minus 2.
    ''' </summary>
    Public Sub BudgetPeriodoGestioneReport(ByVal N_Interim As Integer, ByVal DateArray As Date(), ByVal DataInizio As Date, ByVal DataFine As Date)

        NomeTabella = "BudgetRevisionAndExpensesLP"
        FocusSheet(NomeTabella)
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Applies the font a second time with size 8 added, so every cell on the sheet uses Times
        ' New Roman at size 8.
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' From here, a failing statement shows its error text and execution continues with the
        ' following statement instead of stopping the report.
        On Error GoTo L1

        Intesta_Progetto(DateArray, 0)
        'Inserimento Date
        'mette titolo PS e colonne gestione
        Col = 0
        N = 0
        ' Steps Col from 1 to 6 while N runs from 0 to 5; only on the last pass (N = 5, Col = 6)
        ' is DateArray(17) written into row 6 and 5 stored in arrayColonne(0).
        Do
            Col = Col + 1
            If N = 5 Then
                MyXl.Application.Cells(6, Col).Value = DateArray(17)
                arrayColonne(0) = N

            End If
            N = N + 1
            'prossima colonna

        Loop While N <= 5
        Colonne1 = 6 'numero colonna descrizione interim
        Col = Colonne1
        Col = Col + 1
        MyXl.Application.Cells(6, Col).Font.Bold = True
        ' With a revision number the date comes from DateArray(11 + N_revisione), for example
        ' index 14 for revision 3; without one, DateArray(17) is written one column further right,
        ' in column 8.
        If Not IsNothing.IsNt(N_revisione) Then
            MyXl.Application.Cells(6, Col).Value = CDate(DateArray(11 + N_revisione))
        Else
            MyXl.Application.Cells(6, Col + 1).Value = DateArray(17)
        End If

        Col = Col + 1
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(6, Col).Font.Bold = True

        Col = Col + 1 ' N_Interim_Precedente (interim-1)
        ' Column 10 receives the date of the previous interim; with N_Interim = 4 that is
        ' DateArray(2), and column 11 then gets DateArray(3).
        MyXl.Application.Cells(6, Col).Value = CDate(DateArray(N_Interim - 2))
        MyXl.Application.Cells(6, Col).Font.Bold = True

        Col = Col + 1 ' N_Interim (interim)
        MyXl.Application.Cells(6, Col).Value = CDate(DateArray(N_Interim - 1))
        MyXl.Application.Cells(6, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(6, Col).Font.Bold = True

        sql = "SELECT "
        sql += vbCrLf & " conti.category,"
        sql += NomeTabellaBdg.NomeTabellaBudget & ".ContoReport, "
        sql += NomeTabellaBdg.NomeTabellaBudget & ".NomeConto, "
        ' Currency 1001 or no currency reads BudgetApproved; any other currency reads
        ' BudgetProposal, but both are aliased BudgetApproved so the exported column layout stays
        ' the same.
        If Id_Valuta = 1001 Or IsNothing.IsNt(Id_Valuta) Then
            sql += vbCrLf & " sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetApproved) As BudgetApproved"

        Else
            sql += vbCrLf & " sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetProposal) as BudgetApproved "
        End If

        ' The revision column is cumulative: for revision 3 it adds Revision1, Revision2 and
        ' Revision3, while budgetrevised takes BudgetRevised3 directly.
        Select Case N_revisione
            Case 1
                sql += vbCrLf & ", sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) As revision,"
                sql += vbCrLf & " sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetRevised1) As budgetrevised  "

            Case 2
                sql += vbCrLf & ", (sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) "
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision2)) As revision,"
                sql += vbCrLf & "sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetRevised2) as budgetrevised  "

            Case 3
                sql += vbCrLf & ", (sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) "
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision2)"
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision3)) As revision,"
                sql += vbCrLf & "sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetRevised3) As budgetrevised  "

            Case 4
                sql += vbCrLf & ", (sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) "
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision2)"
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision3)"
                sql += vbCrLf & "+ sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision4)) As revision,"
                sql += vbCrLf & "sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetRevised4) as budgetrevised  "

            Case 5
                sql += vbCrLf & ", (sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision1) "
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision2)"
                sql += vbCrLf & "+sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision3)"
                sql += vbCrLf & "+ sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision4)"
                sql += vbCrLf & "+ sum(" & NomeTabellaBdg.NomeTabellaBudget & ".Revision5)) As revision,"
                sql += vbCrLf & "sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetRevised5) as budgetrevised  "

            ' Without a recognised revision number, revision is zero and budgetrevised repeats the
            ' base budget column chosen by currency.
            Case Else
                sql += vbCrLf & ", 0 As revision,"
                If Id_Valuta = 1001 Or IsNothing.IsNt(Id_Valuta) Then
                    sql += vbCrLf & "sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetApproved) As budgetrevised"

                Else
                    sql += vbCrLf & "sum(" & NomeTabellaBdg.NomeTabellaBudget & ".BudgetProposal) as budgetrevised "
                End If
        End Select
        ' The comma separates budgetrevised from the expression returned by F_EstraiInterimR,
        ' which supplies the spending column spesoAdesso.
        sql += vbCrLf & ","
        'spesato oggi
        sql += F_EstraiInterimR(N_Interim, DateArray, NomeTabellaBdg.NomeTabellaBudget, DataRep)
        sql += vbCrLf & " as spesoAdesso"

        sql += vbCrLf & "," & EstraNonEleggibile(Id_Progetto, NomeTabellaBdg.NomeTabellaBudget, DataRep) & " as NonEleggibile"

        sql += vbCrLf & " FROM "
        sql += NomeTabellaBdg.NomeTabellaBudget


        sql += vbCrLf & " INNER JOIN conti ON "
        sql += NomeTabellaBdg.NomeTabellaBudget & ".idconto = conti.idconto"

        sql += vbCrLf & " where "
        ' Accounts whose idchiave ends in ".0" are left out of the sums.
        sql += vbCrLf & " not right(conti.idchiave,2)  = '.0'  "

        ' Grouping includes idconto as well as the report code and name, so two accounts sharing a
        ' ContoReport still give separate rows.
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " conti.category,"
        sql += NomeTabellaBdg.NomeTabellaBudget & ".idconto, "
        sql += NomeTabellaBdg.NomeTabellaBudget & ".ContoReport, "
        sql += NomeTabellaBdg.NomeTabellaBudget & ".NomeConto "
        sql += vbCrLf & " ORDER BY "
        sql += NomeTabellaBdg.NomeTabellaBudget & ".ContoReport "

        ' The recordset is written starting at cell A9; the row count used below is read from
        ' N_RigheRset.
        ExportRsetInXls("A9", sql)
        'Elaborazione subtotali '----------------------------

        Dim ArrayNumColDaSommare = {4, 5, 6, 7, 8, 9, 10, 11, 12, 14, 16, 17, 18, 20}
        If Not IsNothing.IsNt(N_RigheRset) Then
            ' The range spans A7 through column V down to row N_RigheRset + 9; for 40 rows that is
            ' A7:V49.
            Stringa = "A7:V" & N_RigheRset + 9

            MyXl.Application.Visible = True

            MyXl.Application.Cells(2, 1).select
            MyXl.Application.Range(Stringa).Select
            With MyXl.Application.Selection

                ' Inserts a sum row after each change in column A of the range, which holds
                ' conti.category, totalling the listed column positions and replacing any earlier
                ' subtotals.
                .Subtotal(GroupBy:=1, [Function]:=XlConsolidationFunction.xlSum, TotalList:=ArrayNumColDaSommare, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            End With

        End If
        ' Fine Applicazione sub totale '----------------------------------------

        MyXl.Application.Visible = False

        ' Leaves before the label so normal execution never falls into the error handler.
        Exit Sub 'forza uscita

L1:
        MsgBox(Err.Description)
        ' Resumes at the statement after the one that raised the error, so the report keeps
        ' building after the message.
        Resume Next
    End Sub

End Module
