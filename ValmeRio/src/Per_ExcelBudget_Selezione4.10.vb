' Writes a bold total row into the Excel sheet driven through MyXl, closing the block of detail
' rows that began at Riga_InizioD. It advances the shared row counter z and records the new row in
' arrayRigheD. It then writes the same relative SUM formula under each amount column, including
' two columns per currency for N_valute currencies, and puts ratio formulas in four percentage
' columns. It must run after a group's detail rows are written, and it moves Riga_InizioD below
' the total so the next group's sums start there.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.Management

Partial Module Per_ExcelBudget_Selezione4 'v

    Private Sub Totali_D_Eu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)

        ' z holds the last written detail row; the total goes on the row after it.
        z = z + 1

        ' If no detail row was written since the previous total, nothing is written; the sub
        ' returns with z already advanced and Riga_InizioD unchanged.
        If z = Riga_InizioD Then Exit Sub

        ' Example: Riga_InizioD 5 and z 9 give ff 4, so the formula below sums rows 5 to 8 of
        ' whatever column it is placed in.
        ff = z - Riga_InizioD

        Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"

        arrayRigheD(rrD) = z

        ' rrD stops growing at 100, so once it reaches 100 every later total overwrites
        ' arrayRigheD(100).
        If rrD < 100 Then rrD = rrD + 1

        Col = Colonne1

        MyXl.Application.Cells(z, 3).Value = "Total " & memoria_c
        MyXl.Application.Cells(z, 3).Font.Bold = True

        ' One formula string serves every column because its references are relative rows in the
        ' same column.
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' For each currency, two columns are skipped and the third and fourth receive the sum.
        For i = 0 To N_valute - 1
            Col = Col + 1
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Select()

            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True


            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Next


        Col = Col + 1
        MyXl.Application.Cells(z, Col).Select()

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        '________________________________________________________________________________________________________

        Col = 10

        MyXl.Application.Cells(z, Col).Select()
        ' Ratio of column 8 to column 7 on this total row.
        Stringa = "=(RC[-2]/RC[-3])*1"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        'formattazione
        MyXl.Application.Cells(z, Col).Select()
        ' Each assignment replaces the previous one, so the cell ends with the four-decimal
        ' percent format.
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        MyXl.Application.Cells(z, Col).Select()

        ' The position depends on the currency count; with N_valute 2 this is column 22 and the
        ' formula divides column 20 by column 11.
        Col = 11 + (N_valute * 4 + 2) + 1

        MyXl.Application.Cells(z, Col).Select()
        Stringa = "=(RC[-2]/RC[-" & (N_valute * 4 + 2) + 1 & "])*1"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        'formattazione
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' With N_valute 2 this is column 25, dividing column 24 by column 23.
        Col = 11 + (N_valute * 4 + 2 + 1) + 2 + 1

        MyXl.Application.Cells(z, Col).Select()
        Stringa = "=(RC[-1]/RC[-2])*1"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        'formattazione
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        '__________________________________________________________________
        Col = Col + 3

        MyXl.Application.Cells(z, Col).Select()
        ' With N_valute 2 the cell is column 28 and the formula divides column 24 by column 6.
        Stringa = "=(RC[-4]/RC[-" & (N_valute * 4 + 2 + 2) + 10 & "])*1"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        'formattazione
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        '______________

        For f = 1 To Col + 2
            MyXl.Application.Cells(z, f).Select()
            ' Shades the row from column 1 to two columns past the last ratio column.
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 45
        Next

        ' The next group's SUM range starts just below this total.
        Riga_InizioD = z + 1

    End Sub


End Module
