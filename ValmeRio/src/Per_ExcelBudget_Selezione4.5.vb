' Builds grouped rows of an Excel budget sheet through Excel automation, sharing module-level
' state: z is the current sheet row, memoria_c the current third-level account code, and
' Riga_InizioC/Riga_InizioD the first detail row of the open group. Intestazione_C writes a
' formatted group header from the current record of rrcd30 and points both start rows just below
' it. Totali_D later closes the group with a bold total row whose formulas sum from Riga_InizioD
' down to the row above, then moves Riga_InizioD below the total. Totali_D therefore depends on
' Intestazione_C having set memoria_c and Riga_InizioD first.
Partial Module Per_ExcelBudget_Selezione4

    Private Sub Totali_D(ByRef N_revisione As Integer,
                             ByRef N_Interim As Integer,
                             ByRef DateArray() As Date)
        z += 1
        ' The row is already consumed here; when no detail rows follow the header, no total is
        ' written.
        If z = Riga_InizioD Then
            Exit Sub
        Else
            ' Row count of the group, e.g. Riga_InizioD = 10 and z = 14 gives ff = 4 and
            ' SUM(R[-4]C:R[-1]C), covering rows 10 to 13.
            ff = CShort(z - Riga_InizioD)
            ApriDbSede.Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
            ' Records each total row; once rrD reaches 100 it stops advancing, so later totals
            ' overwrite slot 100.
            arrayRigheD(rrD) = z : If rrD < 100 Then rrD += 1
            Col = Colonne1

            MyXl.Application.Cells(z, 3).Value = "Total " & memoria_c
            MyXl.Application.Cells(z, 3).Font.Bold = True 'grassetto
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            ' f keeps the third total column, Colonne1 + 2.
            f = Col
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto

            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto

            ' Each double step leaves one column without a total.
            Col += 1
            Col += 1

            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto

            Col += 1
            Col += 1

            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col += 1
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto

            Col = 23
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto
            Col = 24
            ' Column 24 holds column 21 minus column 23 on the same row.
            ApriDbSede.Stringa = "=(RC[-3])-(RC[-1])"
            MyXl.Application.Cells(z, Col).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True 'grassetto

            ' The next group starts counting below this total row.
            Riga_InizioD = z + 1
        End If
    End Sub
    Private Sub Intestazione_C(ByRef N_revisione As Integer,
                               ByRef N_Interim As Integer,
                               ByRef DateArray() As Date)
        z += 1
        ' z is advanced even when the recordset is exhausted.
        If rrcd30.EOF Then
            Exit Sub
        End If

        ' Keeps only the first arrayLivelli(3) characters of the report account code, giving the
        ' third-level group key.
        memoria_c = Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(3)) 'faccio una variabile che tiene conto solo il 3° livello
        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 += " where "
        ' Prefix match on Category, with single quotes doubled so the code cannot break the SQL
        ' string.
        TblInput2 += " Category like '" & Replace(memoria_c, "'", "''") & "%'"
        TblInput2 += " and idprogetto = " & Id_Progetto
        ' Ordering by key makes the first returned account the one whose name labels the header.
        TblInput2 += " order by idchiave "
        rrcd2.Open(TblInput2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

        N = 1
        ' Formats columns 1 through 24 of the header row one cell at a time via Select.
        Do
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True 'grassetto

            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With

            With MyXl.Application.Selection.Interior
                .ColorIndex = 34  'turchese chiaro
            End With


            N += 1 : Loop Until N > 24
        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True 'grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_c
            MyXl.Application.Cells(z, 3).Font.Bold = True 'grassetto
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True 'grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_c
        End If
        ' Closing lets rrcd2 be reopened on the next header.
        rrcd2.Close()

        ' Detail rows and the later total both start right below this header.
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1
        VeroC = True
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1
    End Sub
End Module
