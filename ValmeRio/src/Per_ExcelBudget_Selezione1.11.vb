' Writes one totals row into the Excel sheet held by MyXl, using module-level state shared with
' the rest of the module (z, Col, f, ff, Stringa, rrD, arrayRigheD). Each routine moves z to the
' next row and builds one relative R1C1 SUM formula. It records that row in arrayRigheD and writes
' the same formula across the columns starting at Colonne1. Those columns are: two extra revision
' columns when IsNt(N_revisione) is False, three per interim period, and two closing columns.
' Totali_FipD bolds every filled cell and shades every cell before the two closing ones with
' colour index 34. Totali_D shades only the interim columns and the last column.
Partial Module Per_ExcelBudget_Selezione1

#Region "totali"
    '---------------- TOTALI --------------------------
    Private Sub Totali_FipD(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        ' z is the shared current-row cursor, so the totals land on the row after the last detail
        ' row written.
        z = z + 1
        ff = z - Riga_InizioD
        ' The row offset makes the sum cover rows Riga_InizioD through z-1; with Riga_InizioD 10
        ' and z now 15, ff is 5 and the formula sums rows 10 to 14 of each column.
        Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"

        arrayRigheD(rrD) = z
        ' rrD stops at 100, so from then on each further total row overwrites arrayRigheD(100).
        If rrD < 100 Then rrD = rrD + 1

        ' Every total starts at column Colonne1 and walks right one column at a time through the
        ' shared Col.
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa

        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

        ' The two revision columns are written only when IsNt gives False for the revision number.
        If IsNt(N_revisione) = False Then
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
        End If

        f = Col
        ' Each interim period takes three consecutive columns; with N_Interim 2, this loop fills
        ' six columns.
        For N = 0 To N_Interim - 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
        Next
        ' The last two columns follow the interim groups, for example Colonne1+9 and Colonne1+10
        ' with revisions and two interims.
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa

        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa

        MyXl.Application.Cells(z, Col).Font.Bold = True
    End Sub

    Private Sub Totali_D(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        z = z + 1
        ff = z - Riga_InizioD
        ' Same formula as Totali_FipD, so it also depends on Riga_InizioD being set before the
        ' call.
        Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"

        arrayRigheD(rrD) = z
        If rrD < 100 Then rrD = rrD + 1

        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa

        MyXl.Application.Cells(z, Col).Font.Bold = True

        If IsNt(N_revisione) = False Then
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If

        f = Col
        For N = 0 To N_Interim - 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            Col = Col + 1

            MyXl.Application.Cells(z, Col).Font.Bold = True

            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
        Next
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa

        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Only this closing column gets the shading here, which sets it apart from the column
        ' before it.
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa

        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
    End Sub
#End Region
End Module
