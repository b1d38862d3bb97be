' Shows one supplier's statement of account in a grid, and can export it to Excel. On load, the
' form checks the shared Id_Fornitore, shows the supplier name, and calls Ridimensiona.
' Ridimensiona fills the grid from a three-part UNION query over debts, payments and payment
' instalments. Each part fills only its own amount column and puts zero or the issue date in the
' others, so one invoice shows up as several rows. The export copies the grid through the
' clipboard into a sheet and saves it under the supplier name.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Friend Class FornitoriScadenziarioVisualizza
    Inherits System.Windows.Forms.Form

    Const MARGIN_SIZE As Short = 60
    Private StringaExportDataGrid1 As String
    Private PosDgv1 As Integer
    Private PosStart1 As Integer
    Dim M_bDragOK As Boolean
    Dim M_iDragCol As Short
    Dim xdn As Short
    Dim ydn As Short
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub


    Private Sub FornitoriScadenziarioVisualizza_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Closes the form and stops before any query runs when IsNothing.IsNt returns True for
        ' Id_Fornitore.
        If IsNothing.IsNt(Id_Fornitore) Then Me.Close() : Exit Sub
        ' The label holds the company name and Badge joined by a space, and the Excel export later
        ' reuses it as part of the file name.
        NomeC.Text = CaricaValore("Contatti", "nomesocietà+' '+Badge", "IdContatto", Id_Fornitore)
        Ridimensiona()
    End Sub

    Private Sub Ridimensiona()
        ' A failure while loading the data is shown to the user. Formatting failures, such as
        ' fewer columns, are skipped silently and may leave the grid only partly formatted.
        On Error GoTo ErroreCaricamento
        ' All three SELECTs return the same nine columns in the same order, as UNION requires. For
        ' example, an invoice of 1000 paid by 400 and 600 on two dates gives one row with Debito
        ' 1000 and two rows with Pagam.to 400 and 600.
        sql = " SELECT        "
        sql += vbCrLf & " DataEmissione"
        sql += vbCrLf & " , numerofattura"
        sql += vbCrLf & " , Descrizione"
        sql += vbCrLf & " , SUM(ImportoDebito) AS ImportoDebito"
        sql += vbCrLf & " , DataEmissione as DataPagamento"
        sql += vbCrLf & " , 0 AS ImportoPagamento"
        sql += vbCrLf & " , DataEmissione AS DataPagato"
        sql += vbCrLf & " , 0 AS ImportoPagato"
        sql += vbCrLf & " , IDFornitore"
        sql += vbCrLf & " FROM            FornitoriDebiti FD"
        sql += vbCrLf & " WHERE        (IdFornitore = @IdFornitore)"
        sql += vbCrLf & " GROUP BY DataEmissione, numerofattura, Descrizione,  IdFornitore"
        ' UNION, unlike UNION ALL, drops rows that come out identical across the parts.
        sql += vbCrLf & " UNION"
        sql += vbCrLf & " SELECT      "
        sql += vbCrLf & " FD.DataEmissione"
        sql += vbCrLf & " , FD.numerofattura"
        sql += vbCrLf & " , FD.Descrizione"
        sql += vbCrLf & " , 0 AS ImportoDebito"
        sql += vbCrLf & " , FP.DataPagamento"
        sql += vbCrLf & " , SUM(FP.ImportoPagamento) AS ImportoPagamento"
        sql += vbCrLf & " , FD.DataEmissione AS DataPagato"
        sql += vbCrLf & " , 0 ImportoPagato"
        sql += vbCrLf & " , FP.IdFornitore"
        sql += vbCrLf & " FROM     FornitoriDebiti AS FD "
        sql += vbCrLf & " INNER Join  FornitoriPagamenti FP ON  FD.idDebito = FP.idDebito "
        sql += vbCrLf & " WHERE        (FP.IdFornitore = @IdFornitore)"
        sql += vbCrLf & " GROUP BY FD.DataEmissione, FD.numerofattura, FD.Descrizione, FP.DataPagamento, FP.IdFornitore"
        sql += vbCrLf & " UNION"
        sql += vbCrLf & " SELECT      "
        sql += vbCrLf & " FD.DataEmissione"
        sql += vbCrLf & " , FD.numerofattura"
        sql += vbCrLf & " , FD.Descrizione"
        sql += vbCrLf & " , 0 AS ImportoDebito"
        sql += vbCrLf & " , FD.DataEmissione AS DataPagamento"
        sql += vbCrLf & " , 0 ImportoPagamento"
        sql += vbCrLf & " , FR.DataPagato"
        sql += vbCrLf & " ,  SUM(FR.ImportoPagato) AS ImportoPagato"
        sql += vbCrLf & " , FR.IdFornitore"
        sql += vbCrLf & " FROM   FornitoriRatePagamenti  FR    "
        sql += vbCrLf & " INNER Join FornitoriDebiti AS FD  ON FD.IdDebito = FR.IdDebito"
        sql += vbCrLf & " WHERE        (FR.IdFornitore = @IdFornitore)"
        sql += vbCrLf & " GROUP BY FD.DataEmissione, FD.numerofattura, FD.Descrizione,  FR.IdFornitore"
        sql += vbCrLf & " , FR.DataPagato"
        ' Within one issue date, the debt row sorts first because its ImportoDebito is the largest
        ' and payment rows carry 0 there. Payment rows follow by amount, highest first, then
        ' instalments by DataPagato.
        sql += vbCrLf & " ORDER BY DataEmissione, ImportoDebito desc, ImportoPagamento Desc, DataPagato "
        Dim MyCmd As SqlCommand = cs.CreateCommand
        Apri_Cs()
        Elenco = New DataTable
        MyCmd = cs.CreateCommand
        MyCmd.CommandText = sql
        ' One parameter serves the WHERE clause of all three parts.
        MyCmd.Parameters.AddWithValue("@IdFornitore", Id_Fornitore)
        StringaExportDataGrid1 = MyCmd.CommandText
        Elenco.Clear()
        ' The DataTable takes its columns in SELECT order, so the column indexes 0 to 8 used below
        ' follow that list, and 8 is the supplier id.
        Elenco.Load(MyCmd.ExecuteReader())
        MyCmd.Dispose()
        With DataGrid1
            .InitializeLifetimeService()
            Dim bindingSource As System.Windows.Forms.BindingSource = New BindingSource(Elenco, Nothing)
            .ReadOnly = False
            .DataSource = bindingSource
            If Not DataGrid1.DataSource Is Nothing Then
                For Each column As DataGridViewColumn In DataGrid1.Columns
                    ' Each header is wrapped in an auto-filter header cell, which keeps the
                    ' original cell passed to it.
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
                Next column
            End If
            .RowTemplate.Height = 19
            ' The connection is closed only after Load has read every row into Elenco.
            Cs_close(cs, MyCmd)
            .ReadOnly = True
        End With
        On Error Resume Next
        With DataGrid1
            On Error Resume Next
            .Columns(0).Width = 70
            .Columns(1).Width = 100
            .Columns(2).Width = 250
            .Columns(3).Width = 90
            .Columns(4).Width = 70
            .Columns(5).Width = 90
            .Columns(6).Width = 70
            .Columns(8).Visible = False

            .Columns(0).HeaderText = "DataEmissione"
            .Columns(1).HeaderText = "Nr. Fattura"
            .Columns(2).HeaderText = "Descrizione"
            .Columns(3).HeaderText = "Debito"
            ' Column 4 is DataPagamento, 5 ImportoPagamento, 6 DataPagato and 7 ImportoPagato.
            .Columns(4).HeaderText = "Data Scad."
            .Columns(5).HeaderText = "Pagam.to"
            .Columns(6).HeaderText = "Data"
            .Columns(7).HeaderText = "Pagato"
            ' The three amount columns, 3, 5 and 7, get thousands separators and right alignment,
            ' and their width of 120 replaces the widths set above.
            For i = 3 To 3
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns(i).Width = 120
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            For i = 5 To 5
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns(i).Width = 120
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            For i = 7 To 7
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns(i).Width = 120
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            For i = 0 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next i
        End With
        Exit Sub
' Only errors raised before the On Error Resume Next line reach this message box.
ErroreCaricamento:
        MsgBox(Err.Description)
    End Sub

    Private Sub FornitoriScadenziarioVisualizza_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Any error from Back_Form is ignored, so closing the form always completes.
        Back_Form()
    End Sub
    Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Uses the temporary workbook ExpForm.xlsx, and Excel becomes visible before the paste. The
    ''' first pasted column is then deleted and the other columns shift left. The file is saved as
    ''' "E_conto_" followed by the supplier label.
    ''' </summary>
    Private Sub EsportaInExcel()
        If DataGrid1 Is Nothing Then Exit Sub
        Dim NomeFile As String
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        Dim ContenutoGriglia As System.Windows.Forms.DataObject = DataGrid1.GetClipboardContent
        ' When the grid yields no clipboard content, the method returns with Excel already open
        ' and nothing saved.
        If ContenutoGriglia Is Nothing Then Exit Sub
        ' Replaces whatever the user had on the clipboard.
        Clipboard.SetDataObject(ContenutoGriglia)

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        NomeFile = "E_conto_" & NomeC.Text

        SalvaXls(NomeFile)
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 sets the template and every existing row back to the 19-pixel height used at load.
        ' Other keys do nothing.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    Private Sub FornitoriScadenziarioVisualizza_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The fixed offsets keep the grid inside the form's right and bottom edges, and its left
        ' and top positions stay unchanged.
        DataGrid1.Width = Me.Width - 29
        DataGrid1.Height = Me.Height - DataGrid1.Top - 43
    End Sub
End Class
