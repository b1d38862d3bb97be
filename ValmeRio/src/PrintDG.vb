' Shows a landscape print preview of the grid DGridPrint when the form appears, then closes the
' form once the preview dialog returns. The preview calls PrintPage once per page, and each call
' draws the title, a header of column captions and then data rows until the page bottom is
' reached. Progress across pages is carried by the static r and by i, and both are zeroed after
' the last row.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Public Class PrintDG
    Private Sub PrintDG_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        On Error Resume Next
        ' Static keeps r between PrintPage calls, so each page resumes at the row after the last
        ' one drawn.
        Static r As Integer = 0
        ' Because firstpage is set to True on every call, the title and a header row are drawn at
        ' the top of each page.
        Dim firstpage As Boolean = True

        If firstpage Then
            e.Graphics.DrawString(Titolo.Text, DGridPrint.Font, Brushes.Black, 20, 20)
        End If
        With DGridPrint
            Dim sf As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
            sf.LineAlignment = StringAlignment.Center
            sf.Trimming = StringTrimming.EllipsisCharacter
            Dim y As Single = e.MarginBounds.Top

            On Error Resume Next
            While i < .RowCount
                Dim row As DataGridViewRow = .Rows(r)

                Dim x As Single = 20
                Dim h As Single = 0

                ' Header cells take their sizes from the current row's cells, so the captions line
                ' up with the data columns below.
                If firstpage Then
                    'se prima pagina stampa header
                    Dim c As DataGridViewCell
                    For Each c In row.Cells
                        Dim rect As RectangleF = New RectangleF(x, y, c.Size.Width, c.Size.Height)
                        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                        e.Graphics.DrawString(DGridPrint.Columns(c.ColumnIndex).HeaderText, .Font, Brushes.Black, rect, sf)
                        x += rect.Width
                        h = Math.Max(h, rect.Height)
                    Next
                End If

                y += h
                x = 20
                Dim cd As DataGridViewCell

                For Each cd In row.Cells
                    Dim rect As RectangleF = New RectangleF(x, y, cd.Size.Width, cd.Size.Height)
                    e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
                    e.Graphics.DrawString(DGridPrint.Rows(cd.RowIndex).Cells(cd.ColumnIndex).FormattedValue.ToString(), .Font, Brushes.Black, rect, sf)
                    x += rect.Width
                    h = Math.Max(h, rect.Height)
                Next

                y += h

                firstpage = False
                r = r + 1
                ' y already includes this row, and h is the tallest cell height so far; for
                ' example, with bottom 800, y 780 and h 22, 802 > 800 ends the page.
                If y + h > e.MarginBounds.Bottom Then
                    e.HasMorePages = True
                    i = i + 1
                    firstpage = True
                    Return
                End If

                i = i + 1

            End While

            ' Zeroing the counters here lets a later print start again from the first row.
            r = 0
            i = 0
        End With
    End Sub

    Private Sub PrintDG_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        i = 0
        PrintDocument1.DefaultPageSettings.Landscape = True 'cambia ad Landscape
        PrintPreviewDialog1.PerformAutoScale()
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.ShowDialog()
        ' ShowDialog blocks until the preview is closed, so the form closes only afterwards.
        Me.Close()
    End Sub
End Class
