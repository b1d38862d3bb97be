' Writes the coloured header rows that open each account group in an Excel budget sheet, at three
' nesting levels. Each routine advances the shared row counter z and cuts the current rrcd30
' record's ContoReport to the prefix length in arrayLivelli for its level. It then looks up the
' matching conti rows for Id_Progetto, styles the header across the sheet width and writes the
' prefix and an account name. Finally it resets the start rows of its own and deeper levels to the
' row below, so later detail rows begin after the header. The level A header clears memoria_b,
' memoria_c and VeroC, and the level C header sets VeroC.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports ADODB

Partial Module Per_ExcelBudget_Selezione4


    Private Sub Intestazione_AEu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)

        Dim V As Short


        ' Two increments leave one empty row above a top-level header, where levels B and C
        ' advance by one. z moves even when rrcd30 is at EOF, because the check comes after.
        z = z + 1
        z = z + 1

        If rrcd30.EOF Then Exit Sub


        ' For example, with arrayLivelli(1) = 2 and ContoReport "0312", memoria_a becomes "03".
        memoria_a = Mid(rrcd30!ContoReport, 1, arrayLivelli(1))

        TblInput2 = " select category,idchiave, NomeConto from conti"
        TblInput2 = TblInput2 & " where "
        ' Replace doubles apostrophes so the prefix stays a valid SQL literal. The trailing %
        ' matches every Category that starts with the prefix.
        TblInput2 = TblInput2 & " Category like '" & Replace(memoria_a, "'", "''") & "%'"
        TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 & " order by idchiave "

        ' rrcd2 is shared by all three headers and closed at the end of each, so the next Open
        ' does not fail on an already open recordset.
        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic, -1)
        ' Width grows four columns per currency: N_valute = 2 styles 22 + 8 = 30 columns.
        V = 22 + 4 * N_valute
        For N = 1 To V


            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With


        Next

        ' From here to the end of this routine, errors are skipped, so a failed field read or cell
        ' write leaves that cell unchanged.
        On Error Resume Next

        ' Rows are ordered by idchiave, so the name comes from the lowest-keyed match. With no
        ' match, the report row's own NomeConto is used.
        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_a
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2!nomeconto
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_a
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd30!nomeconto
        End If
        rrcd2.Close()

        ' All four level start rows point just below this top-level header.
        Riga_InizioA = z + 1
        Riga_InizioB = z + 1
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1

        VeroC = False


        ' Clearing the deeper prefixes ties the next B and C headers to this new top-level group.
        memoria_b = ""
        memoria_c = ""

    End Sub

    Private Sub Intestazione_BEu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)

        Dim V As Short


        z = z + 1


        If rrcd30.EOF Then Exit Sub

        ' This follows level A with prefix length arrayLivelli(2), a smaller font and a different
        ' fill. It resets only the B, C and D start rows, so Riga_InizioA is kept.
        memoria_b = Mid(rrcd30!ContoReport, 1, arrayLivelli(2))


        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 = TblInput2 & " where "
        TblInput2 = TblInput2 & " Category like '" & Replace(memoria_b, "'", "''") & "%'"
        TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 & " order by idchiave "

        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic, -1)
        V = 22 + 4 * N_valute
        For N = 1 To V

            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 34
            End With


        Next


        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_b
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2!nomeconto
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_b
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd30!nomeconto

        End If
        rrcd2.Close()


        Riga_InizioB = z + 1
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1

    End Sub

    Private Sub Intestazione_CEu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)

        Dim V As Short

        z = z + 1


        If rrcd30.EOF Then Exit Sub

        memoria_c = Mid(rrcd30!ContoReport, 1, arrayLivelli(3))


        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 = TblInput2 & " where "
        TblInput2 = TblInput2 & " Category like '" & Replace(memoria_c, "'", "''") & "%'"
        TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 & " order by idchiave "

        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic, -1)
        V = 22 + 4 * N_valute
        For N = 1 To V

            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 34
            End With


        Next


        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_c
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2!nomeconto
        Else
            ' Unlike levels A and B, a prefix with no conti match leaves column 3 empty here.
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_c

        End If
        rrcd2.Close()


        Riga_InizioC = z + 1
        Riga_InizioD = z + 1

        ' VeroC stays True from the first level C header until the next level A header clears it.
        VeroC = True


        Riga_InizioC = z + 1
        Riga_InizioD = z + 1

    End Sub

End Module
