Imports ADODB
Imports System.Data.SqlClient
Imports System.Data
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Globalization.CultureInfo

Partial Module FunzioniXlsBudget

    Public Sub EsportaStTemplate(ByRef DCInterim As Integer, ByVal DataI As Date, ByVal DataF As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef Nome_tabella As String, ByRef Option5 As Boolean, ByRef DateArray() As Date)

        Azzera()

        MyXl.Application.Visible = True

        FocusSheet("BudgetAndExpenditures")

        ' From here on, a failing Excel or query call is skipped and execution continues with the
        ' next statement.
        On Error Resume Next



        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        Dim i As Integer
        Dim NumContratto As String
        Dim Riga As Double

        ' Title, period and contract lines go into column F, rows 1 to 3.
        i = 6

        Riga = 1

        MyXl.Application.Cells(Riga, i).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)

        Riga = 2


        ' Concatenating dates formats them with the current culture.
        MyXl.Application.Cells(Riga, i).Value = "Eligibility between  " & DataI & " to " & DataF & " Report from  " & DataInizio & " to " & DataFine

        Riga = 3
        NumContratto = CaricaValore("progetti", "number", "id", Id_Progetto)
        ' Underscores in the contract number are shown as spaces.
        NumContratto = Replace(NumContratto, "_", " ")

        MyXl.Application.Cells(Riga, i).Value = "Contract Number: " & NumContratto & " Currency: " & DcValuta

        Dim T As Integer
        T = F_ContaTitoli(Id_Progetto)
        ' Headers run along row 4 from column D. Group to Budget eligible fill D to L, the two
        ' expense totals fill M and N, and period dates start at column O.
        i = 4
        Riga = 4
        MyXl.Application.Cells(Riga, i).Value = "Group"
        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Item"
        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Description"
        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Unit"
        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Quantity"

        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Price "
        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "First Budget Approved"
        MyXl.Application.Cells(Riga, i).Font.Bold = True

        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Revisions"
        MyXl.Application.Cells(Riga, i).Font.Bold = True


        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Budget eligible"
        MyXl.Application.Cells(Riga, i).Font.Bold = True

        i = i + 1
        MyXl.Application.Cells(Riga, i).Select()
        MyXl.Application.Cells(Riga, i).Value = "Expenses between " & DateArray(17) & " and " & DataFine
        MyXl.Application.Cells(Riga, i).Font.Bold = True
        i = i + 1
        MyXl.Application.Cells(Riga, i).Select()
        MyXl.Application.Cells(Riga, i).Value = "Eligible exp. between " & DataInizio & " and " & DataFine
        MyXl.Application.Cells(Riga, i).Font.Bold = True

        'Mensilizzazione delle spese

        For N = 0 To C_periodo - 1

            i = i + 1

            Dim W As Date
            W = DateArray(N)

            ' Period header dates are capped at DataFine, so the last column never shows a date
            ' past the report end.
            If DataFine < W Then

                W = DataFine

            End If

            MyXl.Application.Cells(Riga, i).Value = W
            MyXl.Application.Cells(Riga, i).Font.Bold = True


        Next N

        'fine mensilizza

        sql = "SELECT  "

        ' T is the number of title levels, 1 to 3. Each level adds one dotted code column, for
        ' example T1.T2.T3 at level 3.
        Select Case T
            Case 1

                sql = sql & vbCrLf & " contiTitoli.T1 "

            Case 2
                sql = sql & vbCrLf & " contiTitoli.T1 "
                sql = sql & vbCrLf & ", contiTitoli.T1 +'.'+contiTitoli.T2 As T2"

            Case 3

                sql = sql & vbCrLf & " contiTitoli.T1 "
                sql = sql & vbCrLf & ", contiTitoli.T1 +'.'+contiTitoli.T2 As T2 "
                sql = sql & vbCrLf & ", contiTitoli.T1 +'.'+contiTitoli.T2 +'.'+ contiTitoli.T3  As T3"

        End Select


        sql = sql & vbCrLf & " ,conti.category, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto"
        sql = sql & vbCrLf & "  , Conti.UnMisura "
        sql = sql & vbCrLf & "  , Conti.Quant "
        sql = sql & vbCrLf & "  , Conti.Price"

        ' Currency 1001 and any currency other than the report currency both use BudgetApproved.
        ' Only the report currency uses BudgetProposal.
        If Id_Valuta = 1001 Then

            sql = sql & vbCrLf & ", Sum( " & Nome_tabella & ".BudgetApproved) AS BudgetPrevisto "
        ElseIf Id_Valuta = F_ValutaReport(Id_Progetto) Then
            sql = sql & vbCrLf & ", Sum( " & Nome_tabella & ".BudgetProposal) AS BudgetPrevisto "

        Else
            sql = sql & vbCrLf & ", Sum( " & Nome_tabella & ".BudgetApproved) AS BudgetPrevisto "


        End If

        ' The revision column is the running sum of Revision1 up to N_revisione. For N_revisione=3
        ' it is Revision1+Revision2+Revision3, and budgetrevised comes from BudgetRevised3.
        Select Case N_revisione

            Case 1 ' revizione N_1

                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As revision,"

                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As budgetrevised  "


            Case 2  ' revizione N_2

                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as budgetrevised  "

            Case 3  ' revizione N_3

                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As budgetrevised  "

            Case 4
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)"
                sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision4)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as budgetrevised  "

            Case 5
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)"
                sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision4)"
                sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision5)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as budgetrevised  "

            ' With no valid revision number, the revision is 0 and budgetrevised falls back to an
            ' unrevised budget figure chosen by currency.
            Case Else
                'anche questo serve a non calcolare nula nella add.vars budget
                sql = sql & vbCrLf & ", 0 As revision,"

                If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then

                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) As budgetrevised"

                ElseIf Id_Valuta = F_ValutaReport(Id_Progetto) Then

                    sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetProposal) AS BudgetRevised "

                Else
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetApproved) as budgetrevised "

                End If


        End Select

        Dim DataSpeseTotali As Date
        ' Total expenses run from DateArray(17) to DataFine, and eligible expenses from DataInizio
        ' to DataFine. DateArray therefore needs at least 18 elements.
        DataSpeseTotali = DateArray(17)

        sql = sql & F_EstraiSpesoTotale("T", DataSpeseTotali, DataFine, Option5, Nome_tabella)
        'estraggo il totale eleggibile
        sql = sql & F_EstraiSpesoTotale("E", DataInizio, DataFine, Option5, Nome_tabella)

        sql = sql & F_EstraiSpesoInterim(C_periodo, DateArray, Option5, Nome_tabella, DataFine)

        ' Spese columns are padded with zeros up to Spese12, so the layout always has twelve
        ' period columns. For C_periodo=9, Spese10 to Spese12 are 0. The fixed subtotal column
        ' lists depend on this.
        If C_periodo < 12 Then

            ' The loop counter is VariabiliComuni.i, not the local i, so the header column counter
            ' is not touched.
            For VariabiliComuni.i = C_periodo + 1 To 12
                sql = sql & vbCrLf & " , 0 as Spese" & VariabiliComuni.i
            Next

        End If

        sql = sql & vbCrLf & "," & EstraNonEleggibile(Id_Progetto, Nome_tabella, Option5) & " as NonEleggibile"
        ' S_Unione adds Titolobreve in four places: SELECT, the join to progetti, GROUP BY and
        ' ORDER BY. All four must change together.
        If S_Unione Then

            sql = sql & vbCrLf & ",Titolobreve"

        End If


        sql = sql & vbCrLf & " FROM " & Nome_tabella

        sql = sql & vbCrLf & " INNER join conti on conti.idconto=" & Nome_tabella & ".idconto "
        sql = sql & vbCrLf & " LEFT join contiTitoli on conti.idtitolo= contiTitoli.idtitolo "
        If S_Unione Then

            sql = sql & vbCrLf & " INNER join progetti on conti.idprogetto=progetti.id "

        End If

        ' GROUP BY must repeat every non-aggregated SELECT expression with the same text,
        ' including the title expressions chosen by T. IdConto is grouped but not selected, so
        ' accounts sharing a ContoReport stay on separate rows.
        sql = sql & vbCrLf & " GROUP BY  "

        sql = sql & vbCrLf & Nome_tabella & ".ContoReport, "
        sql = sql & vbCrLf & Nome_tabella & ".NomeConto,"

        sql = sql & vbCrLf & "  Conti.UnMisura , "
        sql = sql & vbCrLf & "  Conti.Quant , "
        sql = sql & vbCrLf & "  Conti.Price, "

        Select Case T
            Case 1

                sql = sql & vbCrLf & " contiTitoli.T1, "

            Case 2
                sql = sql & vbCrLf & " contiTitoli.T1 "
                sql = sql & vbCrLf & ", contiTitoli.T1+'.'+contiTitoli.T2, "

            Case 3

                sql = sql & vbCrLf & " contiTitoli.T1 "
                sql = sql & vbCrLf & ", contiTitoli.T1+'.'+contiTitoli.T2 "
                sql = sql & vbCrLf & ", contiTitoli.T1+'.'+contiTitoli.T2+'.'+contiTitoli.T3, "

        End Select

        sql = sql & vbCrLf & " conti.category, "
        sql = sql & Nome_tabella & ".IdConto "
        If S_Unione Then

            sql = sql & vbCrLf & ",Titolobreve"

        End If

        ' Subtotal groups rows by runs of equal values, so the result order decides which rows
        ' fall into each group.
        sql = sql & vbCrLf & " ORDER BY  " & Nome_tabella & ".ContoReport"
        If S_Unione Then

            sql = sql & vbCrLf & ",Titolobreve"

        End If

        ' Template title columns are removed before the export, so the recordset written at A5
        ' lines up with the remaining headers. T=1 deletes column B twice, which removes the
        ' original B and C. T=3 keeps all of them.
        Select Case T
            Case 1
                MyXl.Application.Columns("B:B").Select()
                MyXl.Application.Columns(2).Delete()
                MyXl.Application.Columns("B:B").Select()
                MyXl.Application.Columns(2).Delete()
            Case 2
                MyXl.Application.Columns("C:C").Select()
                MyXl.Application.Columns(3).Delete()
            Case 3

        End Select
        ' Data starts at row 5, directly under the header row 4.
        ExportRsetInXls("A5", sql)


        'a questo punto ho :
        'nelle prime due colonne , la 1a e la 2a col un codice che identifica i titoli ( se ce ne sono piu di uno)
        'a seguire la 3a la 4a e 5a che sono tag per l'identificazime del conto
        'a sguire la 6 la 7 e la 8 che sono l'unita di misura la quantita e il prezzo
        'a seguire una colonna che è il budget approvvato
        'a seguire una colonna che è la revisione eseguita
        'a seguire n col che sono il bilancio mensilizzato
        'a seguire due col che sono il bilancio totale e il bilancio eleggibile

        '' col1 col con il Codice del Titolo II-> MANUTENZIONE ORDINARIA
        '' col 2 col  Codice Titolo II-1-> OPERE EDILI E IMPIANTISTICHE
        ' col 3 col Codice titolo II-1-2-> ATTIVITA IMPIANTISTICHE
        '   col 4 codice Report se ce ne sono due zero
        '   col 5 codice Report se ce ne sono due im segue id conto conto a destra per il conto
        '   col 6 col nome conto
        '   col 7 col Unità di misura
        '   col 8 col quantita
        '   col 9 col prezzo
        '   col 10 col budget approvato
        '   col 11 col revizione
        '   col n-4 col spese totali
        '   col n-3 col totale eleggibile
        '   col n-2 col eleggibile

        'bisogna ottenere quanto segue:
        ''col 1 codice Report se e un codice unico
        ''col 2 id conto se e un codice unico
        ''col 3 Codice Report prima categoria + id conto
        ''col 4 conto un oggetto con Codice Report prima categoria+ id conto + nome conto
        ''col 5 col la valuta
        ''col 6 col nome conto
        ''cel col 7-> Unita di Misura
        ''col 8 col quantita
        ''col 9 la col quantita per in prezzo


        'faccio i subtotali per col 3 che sono i codici dei titoli di 1 2 e 3
        'faccio i subtotali per col 2 e per col 1




        Dim ArrayCol1() As Integer
        Dim ArrayCol2() As Integer
        Dim ArrayCol3() As Integer


        ' Each array lists 18 absolute sheet columns to total. The lists for T=2 and T=3 are
        ' shifted by one and two columns for the extra title levels. Entries must stay in step
        ' with the SELECT column order and the columns deleted before export.
        ReDim ArrayCol1(17)
        ReDim ArrayCol2(17)
        ReDim ArrayCol3(17)


        ArrayCol1(0) = 8 ' budget Approvato
        ArrayCol1(1) = 9 ' Revisione prima
        ArrayCol1(2) = 10
        ArrayCol1(3) = 11
        ArrayCol1(4) = 12
        ArrayCol1(5) = 13
        ArrayCol1(6) = 14
        ArrayCol1(7) = 15
        ArrayCol1(8) = 16
        ArrayCol1(9) = 17
        ArrayCol1(10) = 18 'fine mese calcolato
        ArrayCol1(11) = 19 'budget revisionato
        ArrayCol1(12) = 21 'spese totali
        ArrayCol1(13) = 22  'spese eleggibili
        ArrayCol1(14) = 23 ' non eleg
        ArrayCol1(15) = 24 'ricavi
        ArrayCol1(16) = 25 'delta
        ArrayCol1(17) = 27 ' non eleggibile

        ArrayCol2(0) = 9 ' budget Approvato
        ArrayCol2(1) = 10 ' Revisione prima
        ArrayCol2(2) = 11
        ArrayCol2(3) = 12
        ArrayCol2(4) = 13
        ArrayCol2(5) = 14
        ArrayCol2(6) = 15
        ArrayCol2(7) = 16
        ArrayCol2(8) = 17
        ArrayCol2(9) = 18
        ArrayCol2(10) = 19 'fine mese calcolato
        ArrayCol2(11) = 21 'budget revisionato
        ArrayCol2(12) = 22 'spese totali
        ArrayCol2(13) = 23  'spese eleggibili
        ArrayCol2(14) = 24 ' non eleg
        ArrayCol2(15) = 25 'ricavi
        ArrayCol2(16) = 26 'delta
        ArrayCol2(17) = 28 ' non eleggibile

        ArrayCol3(0) = 10 ' budget Approvato
        ArrayCol3(1) = 11 ' Revisione prima
        ArrayCol3(2) = 12
        ArrayCol3(3) = 13
        ArrayCol3(4) = 14
        ArrayCol3(5) = 15
        ArrayCol3(6) = 16
        ArrayCol3(7) = 17
        ArrayCol3(8) = 18
        ArrayCol3(9) = 19
        ArrayCol3(10) = 21 'fine mese calcolato
        ArrayCol3(11) = 22 'budget revisionato
        ArrayCol3(12) = 23 'spese totali
        ArrayCol3(13) = 24  'spese eleggibili
        ArrayCol3(14) = 25 ' non eleg
        ArrayCol3(15) = 26 'ricavi
        ArrayCol3(16) = 27 'delta
        ArrayCol3(17) = 29 ' non eleggibile


        MyXl.Application.Visible = True


        ' The subtotal range runs from the header row 4 to 20 rows past the recordset count. Its
        ' last column, AA, AB or AC, is column 27, 28 or 29, matching the last entry in ArrayCol1,
        ' 2 or 3.
        If Not IsNt(N_RigheRset) Then


            Select Case T
                Case 1

                    Stringa = "A4:AA" & N_RigheRset + 20

                Case 2

                    Stringa = "A4:AB" & N_RigheRset + 20

                Case 3

                    Stringa = "A4:AC" & N_RigheRset + 20

            End Select


            MyXl.Application.Visible = True

            MyXl.Application.Cells(2, 1).select()

            MyXl.Application.Range(Stringa).Select()


            Select Case T
                Case 1
                    ' T=1 replaces any existing subtotals. For T=2 and T=3 every call passes
                    ' Replace:=False, so each later level nests inside the earlier ones. Levels
                    ' must run outer to inner: column 1, then 2, then 3.
                    MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=XlConsolidationFunction.xlSum, TotalList:=ArrayCol1, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                    'subtotal budget
                Case 2


                    MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=XlConsolidationFunction.xlSum, TotalList:=ArrayCol2, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

                    'subtotal budget
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=XlConsolidationFunction.xlSum, TotalList:=ArrayCol2, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    'subtotal budget

                Case 3


                    MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=XlConsolidationFunction.xlSum, TotalList:=ArrayCol3, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    'subtotal budget
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=XlConsolidationFunction.xlSum, TotalList:=ArrayCol3, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    'subtotal budg

                    MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=XlConsolidationFunction.xlSum, TotalList:=ArrayCol3, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            End Select


        End If


        ' R gives the column before the first period column: 8, 9 or 10 by T, plus 4, so 12, 13 or
        ' 14. C = R + 14 is the Titolobreve column, which is 28 for T=3.
        Dim R As Integer
        R = 10

        Select Case T

            Case 1

                R = 8

            Case 2
                R = 9

            Case 3

        End Select

        R = R + 4

        Dim C As Integer
        C = R + 12 + 2

        Stringa = Lettera(C)

        ' Without S_Unione the query has no Titolobreve column, so that template column is
        ' removed.
        If S_Unione = False Then

            MyXl.Application.Columns(Stringa).select()
            MyXl.Application.Columns(Stringa).Delete()
            C = C - 1

        End If

        ' Unused period columns are deleted here. The range starts just after the last used period
        ' and spans 12 - DCInterim columns. For T=3 and DCInterim=9, R=14, so columns 24 to 26 are
        ' removed. The Titolobreve column deleted above lies to the right of this range, so
        ' deleting it first leaves these indices unchanged.
        If DCInterim < 12 Then

            R = R + DCInterim + 1

            Stringa = Lettera(R)
            Dim Colonne As String = Stringa
            R = R + 11 - DCInterim

            Stringa = Lettera(R)
            Colonne = Colonne & ":" & Stringa

            MyXl.Application.Columns(Colonne).Select()
            MyXl.Application.Columns(Colonne).Delete()


        End If

        MyXl.Application.Visible = False

        Exit Sub
Fine:
        MsgBox(Err.Description,,)
        Resume Next


    End Sub
End Module
