' Fills the "Budget and Interims" worksheet of the running Excel instance with a project's budget
' and spending report: title rows, a header row, one SQL query exported from row 5, then nested
' subtotals and removal of unused interim columns. The query is built as text, and its column list
' is kept in step with the header layout by the title-level count NL from F_ContaTitoli. The
' column numbers used in the later subtotal and deletion steps assume that same layout. Any error
' shows a message box and execution resumes at the next statement, so a failed step does not stop
' the export.
Imports Microsoft.Office.Interop
Imports Microsoft.Office
Imports Microsoft.Office.Interop.Excel
Imports System


Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' DCInterim is how many interim budget/spending column pairs survive the final deletion,
    ''' C_periodo is how many periods get real budget columns, and DateArray holds period end dates
    ''' at indexes 0 to 12 plus the start of the expenses column at index 17.
    ''' </summary>
    Public Sub EsportaStTemplateInterim(ByRef DCInterim As Integer, ByVal DataI As Date, ByVal DataF As Date, ByRef DataInizio As Date, _
                                   ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef Nome_tabella As String, _
                                   ByRef Option5 As Boolean, ByRef DateArray() As Date)

        MyXl.Application.Visible = True

        ' All later writes go through MyXl.Application.Cells, which targets the active sheet, so
        ' the target sheet must be focused first.
        FocusSheet("Budget and Interims")

        'inserisce la spesa(storico + interms) e i budget in excel

        On Error GoTo Interim_Error
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        Dim DataInizioperiodo As Date
        Dim DataFineperiodo As Date
        Dim x As String
        Dim stringa As String

        Dim intestazione As String

        Dim DataLavoro As Date

        Dim j1 As Double
        Dim ii As Integer
        Dim titolo As String

        ii = 6
        j1 = 1
        MyXl.Application.Cells(j1, ii).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)

        ii = 6
        j1 = 2
        MyXl.Application.Cells(j1, ii).Value = "Eligibility between  " & DataI & " to " & DataF & " Report from  " & DataInizio & " to " & DataFine

        ii = 6
        j1 = 3
        titolo = CaricaValore("progetti", "number", "id", Id_Progetto)


        titolo = Replace(titolo, "_", " ")
        MyXl.Application.Cells(j1, ii).Value = "Contract Number: " & titolo & " Currency: " & DcValuta

        Dim NL As Integer
        ' NL decides how many title columns (T1, T1.T2, T1.T2.T3) the query returns, and every
        ' later column number shifts right by one per extra level.
        NL = F_ContaTitoli(Id_Progetto)

        ii = 4
        j1 = 4
        ' Row 4 is laid out for three title levels; the T2/T3 headers that the query will not fill
        ' are deleted just before the export.
        MyXl.Application.Cells(j1, 1).Value = "T1"
        MyXl.Application.Cells(j1, 1).Font.Bold = True
        MyXl.Application.Cells(j1, 2).Value = "T2"
        MyXl.Application.Cells(j1, 2).Font.Bold = True
        MyXl.Application.Cells(j1, 3).Value = "T3"
        MyXl.Application.Cells(j1, 3).Font.Bold = True
        MyXl.Application.Cells(j1, ii).Value = "Group"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Item"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Description"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Unit"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Quantity"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Price "
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "First Budget Approved"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Revisions"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Value = "Budget eligible"
        MyXl.Application.Cells(j1, ii).Font.Bold = True
        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Select()
        MyXl.Application.Cells(j1, ii).Value = "Expenses between " & DateArray(17) & " and " & DataFine

        MyXl.Application.Cells(j1, ii).Font.Bold = True

        ii = ii + 1
        MyXl.Application.Cells(j1, ii).Select()
        MyXl.Application.Cells(j1, ii).Value = "Eligible exp. between " & DataInizio & " and " & DataFine
        MyXl.Application.Cells(j1, ii).Font.Bold = True


        ' One date label per period goes in row 3, on every other column from column 15, because
        ' each period takes a budget column and a spending column; dates later than DataFine are
        ' shown as DataFine.
        For N = 0 To C_periodo - 1
            ii = ii + 1

            DataLavoro = DateArray(N)

            If DataFine < DataLavoro Then
                DataLavoro = DataFine
            End If

            MyXl.Application.Cells(3, ii).Value = DataLavoro

            MyXl.Application.Cells(3, ii).Font.Bold = True
            ii = ii + 1
        Next

        stringa = "EstraiBudget" & NomePc

        sql = "SELECT  "
        Select Case NL
            Case 1
                sql = sql & vbCrLf & " T1 "
            Case 2
                sql = sql & vbCrLf & " T1 "
                sql = sql & vbCrLf & ", T1 +'.'+T2 As T2"
            Case 3
                sql = sql & vbCrLf & " T1 "
                sql = sql & vbCrLf & ", T1 +'.'+T2 As T2 "
                sql = sql & vbCrLf & ", T1 +'.'+T2 +'.'+ T3  As T3"
        End Select
        sql = sql & vbCrLf & " , B.category "
        sql = sql & vbCrLf & " , B.ContoReport "
        sql = sql & vbCrLf & " , B.NomeConto"
        sql = sql & vbCrLf & " , B.UnMisura "
        sql = sql & vbCrLf & " , B.Quant "
        sql = sql & vbCrLf & " , B.Price"
        sql = sql & vbCrLf & " , B.FirstBudgetApproved "
        sql = sql & vbCrLf & " , (Revision1+Revision2+Revision3+Revision4+Revision5) As revision"
        sql = sql & vbCrLf & " , (FirstBudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) As  Budget"
        ' N is reset so the first period's spending ends at DateArray(0).
        N = 0

        stringa = "B"

        ' devo passare le date ...
        DataInizioperiodo = DateArray(17)
        DataFineperiodo = DataFine
        ' This spending column, from DateArray(17) to DataFine, fills "Expenses between"; the next
        ' one, from DataI to DataF, fills "Eligible exp.".
        sql = sql & vbCrLf & ", " & F_StringaSpeso(stringa, DataInizioperiodo, DataFineperiodo)

        DataInizioperiodo = DataI
        DataFineperiodo = DataF
        sql = sql & vbCrLf & ", " & F_StringaSpeso(stringa, DataInizioperiodo, DataFineperiodo)

        sql = sql & vbCrLf & ", Budget1 "
        DataInizioperiodo = DataI
        DataFineperiodo = DateArray(N)
        sql = sql & vbCrLf & ", " & F_StringaSpeso(stringa, DataInizioperiodo, DataFineperiodo)

        ' Each later period starts the day after the previous end; DateSerial rolls an overflowing
        ' day into the next month, e.g. 31 Jan gives day 32, which becomes 1 Feb. The end is
        ' capped at DataFine.
        For N = 1 To C_periodo - 1
            X = (N + 1).ToString
            sql = sql & vbCrLf & ", " & "Budget" & X

            DataInizioperiodo = DateSerial(Year(DataFineperiodo), Month(DataFineperiodo), Microsoft.VisualBasic.DateAndTime.Day(DataFineperiodo) + 1)
            DataFineperiodo = DateArray(N)
            If DataFine < DataFineperiodo Then
                DataFineperiodo = DataFine
            End If

            sql = sql & vbCrLf & ", " & F_StringaSpeso(stringa, DataInizioperiodo, DataFineperiodo)
        Next
        ' After the previous loop N equals C_periodo, or 1 when C_periodo is 1 or less, so this
        ' pads with a constant 0 budget column up to index 12, always giving 12 pairs; e.g.
        ' C_periodo = 4 gives Budget1 to Budget4 and then 8 padded pairs. End dates here are not
        ' capped at DataFine.
        For N = N + 1 To 12
            X = (N + 1).ToString
            sql = sql & vbCrLf & ", " & "0"

            DataInizioperiodo = DateSerial(Year(DataFineperiodo), Month(DataFineperiodo), Microsoft.VisualBasic.DateAndTime.Day(DataFineperiodo) + 1)
            DataFineperiodo = DateArray(N)

            sql = sql & vbCrLf & ", " & F_StringaSpeso(stringa, DataInizioperiodo, DataFineperiodo)
        Next

        ' With S_Unione the project short title is reached by joining through Conti to PROGETTI,
        ' and it is added both as the last column and as the last sort key.
        If S_Unione Then sql += vbCrLf & ",Titolobreve"

        sql = sql & vbCrLf & " FROM EstraiBudget" & NomePc & " AS B"
        If S_Unione Then
            sql += vbCrLf & "INNER JOIN Conti C on C.idconto=B.idconto"
            sql += vbCrLf & "INNER JOIN PROGETTI P on P.id=C.idprogetto"
        End If

        sql = sql & vbCrLf & " ORDER BY "

        sql = sql & vbCrLf & "  ContoReport "
        sql = sql & vbCrLf & " , NomeConto"
        If S_Unione Then sql += vbCrLf & ",Titolobreve"

        ' Unused title headers are removed so that row 4 lines up with the recordset's columns;
        ' for NL = 1, column B is deleted twice because T3 slides into B after T2 goes. The row 3
        ' date labels shift left with them.
        Select Case NL
            Case 1
                MyXl.Application.Columns("B:B").Select()
                MyXl.Application.Columns(2).Delete()
                MyXl.Application.Columns("B:B").Select()
                MyXl.Application.Columns(2).Delete()

            Case 2
                MyXl.Application.Columns("C:C").Select()
                MyXl.Application.Columns(3).Delete()

        End Select

        ' The recordset is written under the headers from A5; N_RigheRset is then read as its row
        ' count.
        ExportRsetInXls("A" & 5, sql)
        ' 
        If IsNt(N_RigheRset) = False Then
            Select Case NL
                Case 1
                    ' The range runs from header row 4 to the last data row, up to column AO; e.g.
                    ' 100 rows give A4:AO105.
                    ApriDbSede.Stringa = "A4:AO" & (N_RigheRset + 5).ToString
                Case 2
                    ApriDbSede.Stringa = "A4:AO" & (N_RigheRset + 5).ToString
                Case 3
                    ApriDbSede.Stringa = "A4:AO" & (N_RigheRset + 5).ToString

            End Select

            ' inizio inserimento subtotali

            MyXl.Application.Visible = True

            MyXl.Application.Cells(2, 1).select
            MyXl.Application.Range(ApriDbSede.Stringa).Select()

            Select Case NL

                Case 1
                    ' Subtotal groups on column 1 and sums the listed columns, which start at
                    ' FirstBudgetApproved: column 8 here, 9 for NL = 2 and 10 for NL = 3.
                    Dim arr() As Integer = {8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36}

                    MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=arr, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

                Case 2
                    Dim arr() As Integer = {9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 39}

                    MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=arr, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                    ' Replace:=False on the inner levels keeps the outer subtotals, so totals nest
                    ' by T1, then T1.T2, then T1.T2.T3.
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=arr, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

                Case 3
                    Dim arr() As Integer = {10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 40}

                    MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=arr, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=arr, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=3, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=arr, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            End Select
            ' fine inserimento subtotali
        End If
        Dim colIniziale As Integer
        ' colIniziale is the FirstBudgetApproved column; adding 4 reaches the "Eligible exp."
        ' column, the last one before the period pairs.
        Select Case NL
            Case 1
                colIniziale = 8
            Case 2
                colIniziale = 9
            Case Else
                colIniziale = 10
        End Select

        colIniziale = colIniziale + 4

        ' colFinale is one past the 24 period columns; e.g. for NL = 1, 12 + 25 = 37, with the
        ' periods in 13 to 36.
        Dim colFinale As Integer = colIniziale + (12 + 12) + 1
        ApriDbSede.Stringa = Lettera(colFinale)
        ' cancello le colonne non piu' utili
        If S_Unione = False Then
            MyXl.Application.Columns(ApriDbSede.Stringa).Select()
            MyXl.Application.Columns(ApriDbSede.Stringa).Delete()
            colFinale = colFinale - 1
        End If

        ' Deletes the period pairs after the first DCInterim: the start is colIniziale +
        ' 2*DCInterim + 1 and the end is that start + 23 - 2*DCInterim. E.g. for NL = 1 and
        ' DCInterim = 4, columns 21 to 36 go. DCInterim = 0 removes all 24 period columns, and 12
        ' or more deletes nothing.
        If DCInterim < 12 Then
            colIniziale = colIniziale + (DCInterim * 2) + 1
            ApriDbSede.Stringa = Lettera(colIniziale)

            intestazione = ApriDbSede.Stringa

            colIniziale = colIniziale + 22 - (DCInterim * 2) + 1

            ApriDbSede.Stringa = Lettera(colIniziale)

            intestazione = intestazione & ":" & ApriDbSede.Stringa
            MyXl.Application.Columns(intestazione).Select()
            MyXl.Application.Columns(intestazione).Delete()

        End If

        ' Excel is hidden again once the sheet is complete.
        MyXl.Application.Visible = False
        Exit Sub

Interim_Error:
        ' Resume Next continues after any failing line, so partial output is possible after an
        ' error.
        MsgBox(Err.Description)
        Resume Next


    End Sub

End Module
