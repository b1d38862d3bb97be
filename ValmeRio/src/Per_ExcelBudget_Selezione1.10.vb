' Writes one bold subtotal row at the next sheet row z. It builds a relative R1C1 formula that
' either points at one recorded row or sums a block ending at the row above, then adds further
' recorded rows. The formula is copied across a column span that grows with N_revisione and
' N_Interim. The row is stored in arrayRigheB for later totals, and the rrD/rrc counters are
' cleared.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math

Partial Module Per_ExcelBudget_Selezione1

    Private Sub Totali_C(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        z = z + 1

        If Not IsNt(Per_ExcelBudget.arrayRigheD(0)) Then
            ' The offset makes the formula point back at the recorded row; for z = 20 and a stored
            ' 15, ff = 5 gives "=(R[-5]C)". The slot is zeroed so the next call will not use it
            ' again.
            ff = z - Per_ExcelBudget.arrayRigheD(0)
            ApriDbSede.Stringa = "=(R[-" & ff & "]C)"
            Per_ExcelBudget.arrayRigheD(0) = 0
        Else
            ' For z = 20 and Riga_InizioC = 10, ff = 10 and the formula sums rows 10 to 19 of the
            ' same column.
            ff = z - Per_ExcelBudget.Riga_InizioC
            ApriDbSede.Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        End If

        If VariabiliComuni.rrD > 0 Then
            ' Only slots 1 to rrD - 1 are read here. Each one used is zeroed and adds one
            ' "+(R[-n]C)" term.
            For i = 1 To VariabiliComuni.rrD - 1
                If Not IsNt(z - Per_ExcelBudget.arrayRigheD(i)) Then
                    ff = z - Per_ExcelBudget.arrayRigheD(i)
                    Per_ExcelBudget.arrayRigheD(i) = 0
                    ApriDbSede.Stringa = ApriDbSede.Stringa & "+(R[-" & ff & "]C)"
                End If
            Next
        End If

        ' Clearing these counters starts the next group with no pending rows.
        VariabiliComuni.rrD = 0
        VariabiliComuni.rrc = 0
        Per_ExcelBudget.arrayRigheB(VariabiliComuni.rrB) = z
        ' rrB stops at 100, so later calls overwrite slot 100 instead of going past it.
        If VariabiliComuni.rrB < 100 Then VariabiliComuni.rrB = VariabiliComuni.rrB + 1
        Col = Per_ExcelBudget.Colonne1

        MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        If Not IsNt(N_revisione) Then
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
        End If
        f = Col

        ' Each interim period writes two formula cells, then moves Col once more, so a third
        ' column is left unwritten.
        For N = 0 To N_Interim - 1
            f = f + 1

            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            f = f + 1

            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            Col = Col + 1
        Next

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

        ' Columns 1 to Col are recolored with 44, replacing the 34 applied above.
        For f = 1 To Col
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 44
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
        Next

    End Sub

End Module
