' Marks a grid's editable columns: columns 3–9, 16–18 and 21–23 are made white and editable, and
' all others light yellow and read-only.
Partial Module I_PD_Adj

    Private Sub FormattaDatagrid(ByVal DataGrid2 As Object)

        ' If a column index does not exist, for example in a grid with fewer than 24 columns, the
        ' failing line is skipped and the next one runs.
        On Error Resume Next

        Dim F As Object

        F = DataGrid2

        ' Yellow is the base colour, and the loops below whiten only the editable ranges.
        For i = 0 To F.ColumnCount - 1
            F.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
        Next i

        i = 3
        Do
            F.Columns(i).DefaultCellStyle.BackColor = Color.White
            i += 1
        Loop Until i > 9

        i = 16
        Do
            F.Columns(i).DefaultCellStyle.BackColor = Color.White
            i += 1
        Loop Until i > 18

        i = 21
        Do
            F.Columns(i).DefaultCellStyle.BackColor = Color.White
            i += 1
        Loop Until i > 23

        F = Nothing

        ' The grid-wide flag is cleared so that the per-column flags below decide which columns
        ' can be edited.
        DataGrid2.ReadOnly = False

        With DataGrid2
            i = 0
            Do
                .Columns(i).ReadOnly = True
                i += 1
            Loop Until i > 2
            i = 3
            Do
                .Columns(i).ReadOnly = False
                i += 1
            Loop Until i > 9
            i = 10
            Do
                .Columns(i).ReadOnly = True
                i += 1
            Loop Until i > 15
            i = 16
            Do
                .Columns(i).ReadOnly = False
                i += 1
            Loop Until i > 18
            i = 19
            Do
                .Columns(i).ReadOnly = True
                i += 1
            Loop Until i > 20
            i = 21
            Do
                .Columns(i).ReadOnly = False
                i += 1
            Loop Until i > 23
        End With

    End Sub

End Module
