' Writes a group header row to the Excel sheet for the current report account's code prefix, names
' it from the project's accounts and marks where the group's detail rows start.
Imports ADODB
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Data.SqlClient

Partial Module Per_ExcelBudget



    Private Sub Intestazione_C(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        z = z + 1
        ' Keeps the first arrayLivelli(3) characters: with 4, code 12345678 gives 1234.
        memoria_c = Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(3))

        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 = TblInput2 & " where "
        ' Quotes are doubled for the SQL literal, and % matches any category starting with the
        ' prefix.
        TblInput2 = TblInput2 & " Category like '" & Replace(memoria_c, "'", "''") & "%'"
        TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto
        ' This ordering makes column 3 show the name of the account with the lowest key.
        TblInput2 = TblInput2 & " order by idchiave "

        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic, -1)

        Dim j As Integer = rrcd30.Fields.Count

        ' Styles one cell for each rrcd30 field.
        For N = 1 To j
            MyXl.Application.Cells(z, N).Select()

            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 34 ' celeste più chiaro
            End With

        Next N

        ' Without a match, column 3 stays blank.
        If rrcd2.EOF = False Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_c

            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value

        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_c

        End If


        rrcd2.Close()


        ' Detail rows start below the header.
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1
        VeroC = True

        Riga_InizioC = z + 1
        Riga_InizioD = z + 1

    End Sub


End Module
