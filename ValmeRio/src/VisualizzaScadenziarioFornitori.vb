' Shows a read-only grid of one supplier's payment installments, each joined with the debt it
' belongs to. On load the form queries the database for the supplier in Id_Fornitore and fills the
' shared Elenco table. It then binds that table to DataGrid1 through a BindingSource and sets
' column widths and number formats by position. Closing the form, by button or otherwise, runs
' Back_Form, and F12 restores the default row height.
Imports System.Data.SqlClient
Friend Class VisualizzaScadenziarioFornitori
    Inherits System.Windows.Forms.Form

    Private Const MARGIN_SIZE As Short = 60
    Private M_bDragOK As Boolean
    Private M_iDragCol As Short
    Private xdn As Short
    Private ydn As Short

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Private StringaExportDataGrid1 As String

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub VisualizzaScadenziarioFornitori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Nothing is queried when IsNt is true for Id_Fornitore; the form closes at once.
        If IsNt(Id_Fornitore) = True Then

            Close()
            Exit Sub

        End If


        Dim Acm1 As DataGridViewAutoFilterColumnHeaderCell
        Dim r As Short
        Dim max_colonne As Short
        Dim Barra() As String
        Dim F As Windows.Forms.DataGridViewColumn
        Dim D3 As DataGridViewAutoFilterColumnHeaderCell


        ' The column order here fixes the indices used below: 0 to 3 are the dates and invoice
        ' number, 4 and 5 the installment counts, 6 the description, and 7 to 9 the three amounts
        ' cast to two decimals.
        sql = "SELECT  "

        sql = sql & vbCrLf & " FornitoriDebiti.DataEmissione as [Data Em.],"
        sql = sql & vbCrLf & " FornitoriDebiti.numerofattura,"
        sql = sql & vbCrLf & " FornitoriPagamenti.IdData as [Data Scad], "
        sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento as [Data Pag.],"
        sql = sql & vbCrLf & " FornitoriPagamenti.NRrate,"
        sql = sql & vbCrLf & " FornitoriPagamenti.RataNr, "
        sql = sql & vbCrLf & " FornitoriDebiti.Descrizione, "
        sql = sql & vbCrLf & " cast((FornitoriDebiti.ImportoDebito)  AS decimal(18, 2)) As Debito, "
        sql = sql & vbCrLf & " cast((FornitoriPagamenti.ImportoPagamento)  AS decimal(18, 2)) As Scadenze,"
        sql = sql & vbCrLf & " cast((FornitoriPagamenti.ImportoPagato)  AS decimal(18, 2)) As Pagato"

        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " contatti inner join FornitoriPagamenti"
        sql = sql & vbCrLf & " ON contatti.IdContatto = FornitoriPagamenti.IDFornitore"
        ' The left join keeps installments whose IdDebito has no matching debt, showing null debt
        ' columns, while the inner join drops installments whose IDFornitore has no contatti row.
        sql = sql & vbCrLf & " left join  FornitoriDebiti ON "
        sql = sql & vbCrLf & " FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " FornitoriPagamenti.IDFornitore = " & Id_Fornitore
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " FornitoriDebiti.DataEmissione, "
        sql = sql & vbCrLf & " FornitoriPagamenti.IdData, "
        sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento,"
        sql = sql & vbCrLf & " FornitoriPagamenti.RataNr, "
        sql = sql & vbCrLf & " FornitoriDebiti.ImportoDebito"

        ' Apri_Cs runs before cs creates the command, and Cs_close later receives both cs and cmd.
        Apri_Cs()

        Dim cmd As SqlCommand
        Dim Sql2 As String
        Dim vettore(9) As String
        Dim x As Short
        Dim FiltriCalcolati As String
        Dim ConFiltro As Short


        Elenco = New DataTable
        cmd = cs.CreateCommand

        cmd = cs.CreateCommand
        cmd.CommandText = sql


        ' The query text is kept in StringaExportDataGrid1 for exporting the grid.
        StringaExportDataGrid1 = cmd.CommandText   ' per export grid

        Elenco.Clear()
        Elenco.Load(cmd.ExecuteReader())
        cmd.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bsSource As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bsSource
        If Not DataGrid1.DataSource Is Nothing Then

            For Each F In DataGrid1.Columns

                ' Each column's header cell is replaced by a
                ' DataGridViewAutoFilterColumnHeaderCell wrapping the original one; this must
                ' follow setting DataSource, since the columns only exist after binding.
                F.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(F.HeaderCell)
                F.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, Drawing.GraphicsUnit.Pixel)

            Next

        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, cmd)
        DataGrid1.ReadOnly = True


        ' From here a failing statement, such as a column index the query did not return, moves on
        ' to the next statement instead of stopping the load.
        On Error Resume Next

        On Error Resume Next
        With DataGrid1

            .Columns(0).Width = 100
            .Columns(1).Width = 100
            .Columns(2).Width = 100
            .Columns(3).Width = 100
            .Columns(4).Width = 50
            .Columns(5).Width = 50
            .Columns(6).Width = 300

            ' Columns 7 to 9 hold the amounts; for example 1234.5 is shown as 1,234.50, right
            ' aligned.
            For x = 7 To 9
                .Columns(x).DefaultCellStyle.Format = "#,##0.00"
                .Columns(x).Width = 120
                .Columns(x).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next

            For x = 0 To DataGrid1.Columns.Count - 1
                .Columns(x).ReadOnly = True
            Next


        End With

        Close_rrcd()
        Exit Sub
        Resume Next


    End Sub

    Private Sub VisualizzaScadenziarioFornitori_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Back_Form runs on every close, including the one from CmdClose and the early close in
        ' Load, with any error ignored.
        Back_Form()

    End Sub

    Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Close()
    End Sub


    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' Only F12 has an effect; any other key leaves the grid as it is.
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next


            Exit Sub
        Else


        End If


    End Sub
End Class
