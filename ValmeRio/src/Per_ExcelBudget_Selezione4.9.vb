' Writes one bold "Total" row into the open Excel sheet at row z, the row after the last written
' line, using module-level counters shared with the other parts of the module. The total formula
' either points at rows recorded in Per_ExcelBudget.arrayRigheD or sums the rows from
' Per_ExcelBudget.Riga_InizioC up to the row above. That one formula text is copied into a fixed
' pattern of columns that grows by four for each currency. Ratio formulas are then written into
' four computed columns, and the whole row is shaded. The row number is pushed onto arrayRigheB,
' and rrD and rrc are cleared, so the next group starts empty.
Partial Module Per_ExcelBudget_Selezione4
    '*******budget im1_1  19-05-2017 ****************************************************************************************
    Private Sub Totali_C_Eu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)


        ' The total goes on the next free row, and z stays advanced for whatever is written after
        ' it.
        z = z + 1
        ' When IsNt does not return True for the first recorded row, the total points at that row
        ' alone. For example, with z=20 and arrayRigheD(0)=15, ff=5 gives "=(R[-5]C)". The slot is
        ' then zeroed so a later total does not reuse it.
        If IsNothing.IsNt(Per_ExcelBudget.arrayRigheD(0)) <> True Then
            ff = z - Per_ExcelBudget.arrayRigheD(0)
            Global.ValmeRio.ApriDbSede.Stringa = "=(R[-" & ff & "]C)"
            Per_ExcelBudget.arrayRigheD(0) = 0
        Else
            ' Otherwise the group's rows are summed. With z=20 and Riga_InizioC=12, ff=8 gives
            ' "=SUM(R[-8]C:R[-1]C)", which covers rows 12 to 19.
            ff = z - Per_ExcelBudget.Riga_InizioC
            Global.ValmeRio.ApriDbSede.Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        End If
        If rrD > 0 Then
            ' Each further recorded row, up to index rrD-1, is added as "+(R[-n]C)" and then
            ' cleared. With rrD of 0 or 1 nothing is appended.
            For i = 1 To rrD - 1
                If IsNothing.IsNt(z - Per_ExcelBudget.arrayRigheD(i)) <> True Then
                    ff = z - Per_ExcelBudget.arrayRigheD(i)
                    Per_ExcelBudget.arrayRigheD(i) = 0
                    Global.ValmeRio.ApriDbSede.Stringa = Global.ValmeRio.ApriDbSede.Stringa & "+(R[-" & ff & "]C)"
                End If
            Next
        End If
        ' These counters are reset so that the next group collects its own rows from zero.
        rrD = 0
        rrc = 0
        ' The row of this total is stored so that a higher-level total can refer to it. Once rrB
        ' reaches 100 it stops rising, and later totals overwrite slot 100.
        Per_ExcelBudget.arrayRigheB(rrB) = z
        If rrB < 100 Then rrB = rrB + 1
        Col = Per_ExcelBudget.Colonne1
        ' The references are relative R1C1, so the same text in every column refers to that
        ' column's own rows.
        GestisciExcel.MyXl.Application.Cells(z, 3).Value = "Total " & Per_ExcelBudget.memoria_c
        GestisciExcel.MyXl.Application.Cells(z, 3).Font.Bold = True
        ' The formula goes into six adjacent columns starting at Colonne1. One column is then
        ' skipped and the formula goes into Colonne1+7.
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        ' Each currency takes four columns: two are skipped and the formula goes into the next
        ' two. With N_valute=2 that is Colonne1+10, +11, +14 and +15.
        For i = 0 To N_valute - 1
            Col = Col + 1
            Col = Col + 1
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells(z, Col).Select()
            GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
            GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
            GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Next i
        ' After the currency blocks, the formula goes into pairs of columns with one column
        ' skipped between pairs, ending at Colonne1+18+4*N_valute.
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        ' From here fixed column numbers are used in place of Colonne1, so the ratios rely on the
        ' sheet's fixed layout.
        Col = 10
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        ' In column 10 this divides column 8 by column 7.
        Global.ValmeRio.ApriDbSede.Stringa = "=(RC[-2]/RC[-3])*1"
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        ' Of the four formats assigned in turn, the last one, "0.0000%", is the one that stays.
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.00%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.000%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0000%"
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()

        ' The ratio sits at column 14+4*N_valute and divides column 12+4*N_valute by column 11.
        ' For example, with N_valute=2 the formula is in column 22 and reads
        ' "=(RC[-2]/RC[-11])*1".
        Col = 11 + (N_valute * 4) + 2 + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        Global.ValmeRio.ApriDbSede.Stringa = "=(RC[-2]/RC[-" & N_valute * 4 + 2 + 1 & "])*1"
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.00%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.000%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The next ratio is at column 17+4*N_valute and divides the column one to its left by the
        ' column two to its left.
        Col = 11 + (N_valute * 4) + 2 + 1 + 2 + 1
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        Global.ValmeRio.ApriDbSede.Stringa = "=(RC[-1]/RC[-2])*1"
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True

        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.00%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.000%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The last ratio is at column 20+4*N_valute and divides column 16+4*N_valute by column 6,
        ' since the offset 4*N_valute+14 always lands on column 6.
        Col = Col + 3
        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        Global.ValmeRio.ApriDbSede.Stringa = "=(RC[-4]/RC[-" & N_valute * 4 + 14 & "])*1"
        GestisciExcel.MyXl.Application.Cells(z, Col).Value = Global.ValmeRio.ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(z, Col).Font.Bold = True

        GestisciExcel.MyXl.Application.Cells(z, Col).Select()
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.00%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.000%"
        GestisciExcel.MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The row is shaded from column 1 through two columns past the last ratio, which is column
        ' 22+4*N_valute.
        For f = 1 To Col + 2
            GestisciExcel.MyXl.Application.Cells(z, f).Interior.ColorIndex = 44
        Next f

    End Sub

End Module
