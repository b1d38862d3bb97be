' Shows one account's statement in DataGrid1, merging debt rows from ClientiCrediti with collected
' amounts from ClientiIncassi and ClientiRateIncassi, and can export the grid to Excel. On load
' the label NomeC is filled from Contatti using VariabiliComuni.Id_Cliente, then Ridimensiona runs
' one UNION query filtered by VariabiliComuni.Id_Fornitore, loads it into Elenco and binds it
' through a BindingSource. Column widths, headers and formats are set by position, so they depend
' on the SELECT order of the query. The export reuses NomeC.Text to name the saved sheet, so it
' needs Load to have run first.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Partial Friend Class ClientiScadenziarioVisualizza
    Inherits System.Windows.Forms.Form
	
	
	
	Private Const MARGIN_SIZE As Short = 60
	Private M_bDragOK As Boolean
	Private M_iDragCol As Short
	Private xdn, ydn As Short
	
	Dim Command01 As New SqlCommand
    ''' <summary>
    ''' Replaced by a new table on each Ridimensiona call, so the BindingSource built there always
    ''' wraps the latest result.
    ''' </summary>
    Public WithEvents Elenco As New DataTable
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Private PosDgv1 As Integer
    Private PosStart1 As Integer
	Private StringaExportDataGrid1 As String
	
	Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
		Me.Close()
		
	End Sub
	
	Private Sub ClientiScadenziarioVisualizza_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' If IsNt is true for the client id, the form closes before any query runs; FormClosed
        ' still fires and calls Back_Form.
        If IsNt(VariabiliComuni.Id_Cliente) Then
            Me.Close()
            Exit Sub
        End If
		

        ' The label holds the company name and badge joined by a space; EsportaInExcel later
        ' builds the sheet name from it.
        NomeC.Text = CaricaValore("Contatti", "nomesocietà+' '+Badge", "IdContatto", VariabiliComuni.Id_Cliente)

        Ridimensiona()

    End Sub
	
	Private Sub ClientiScadenziarioVisualizza_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        TreatForms.Back_Form()
		
	End Sub
	
	Private Sub ClientiScadenziarioVisualizza_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        On Error GoTo PROC_ERR
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR:  
		Resume Next
		
	End Sub
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        EsportaInExcel()
    End Sub
    Private Sub EsportaInExcel()

        ' Exits silently when there is no grid, before any Excel instance is touched.
        If DataGrid1 Is Nothing = True Then Exit Sub
        GestisciExcel.GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        GestisciExcel.FocusSheet("ExpForm")
        ' The whole grid is selected so GetClipboardContent copies every row, and the paste below
        ' lands at A1 of the focused ExpForm sheet.
        DataGrid1.SelectAll()
        System.Windows.Forms.Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()

        ' The fixed row height is set first, then AutoFit recomputes rows and columns from the
        ' pasted content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        ' Column A is deleted with a left shift, so every pasted column moves one place to the
        ' left.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        ' With NomeC showing "ACME 12" the name passed to SalvaXls is "E_conto_ACME 12".
        Dim NomeFoglio As String = "E_conto_" & NomeC.Text

        SalvaXls(NomeFoglio)
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        Select Case eventArgs.KeyCode

            ' F12 resets both the template used for new rows and every existing row to 19 pixels,
            ' the same height Ridimensiona sets.
            Case System.Windows.Forms.Keys.F12
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            Case Else
        End Select

    End Sub
	Private Sub Ridimensiona()
		
        ' A failure while loading, such as a connection or query error, shows a message and
        ' leaves the grid empty.
        On Error GoTo PROC_ERR
        ' Three SELECT branches share one column shape: each fills only its own amount and puts 0
        ' in the other two, with DataEmissione standing in for dates it lacks, so UNION can stack
        ' them in one grid.
        sql = " SELECT        "
        sql &= vbCrLf & " DataEmissione"
        sql &= vbCrLf & " , numerofattura"
        sql &= vbCrLf & " , Descrizione"
        sql &= vbCrLf & " , SUM(ImportoDebito) AS ImportoDebito"
        sql &= vbCrLf & " , DataEmissione as DataPagamento"
        sql &= vbCrLf & " , 0 AS ImportoPagamento"
        sql &= vbCrLf & " , DataEmissione AS DataPagato"
        sql &= vbCrLf & " , 0 AS ImportoPagato"
        sql &= vbCrLf & " , IDFornitore"
        sql &= vbCrLf & " FROM            ClientiCrediti FD"
        sql &= vbCrLf & " WHERE        (IdFornitore = @IdFornitore)"
        sql &= vbCrLf & " GROUP BY DataEmissione, numerofattura, Descrizione,  IdFornitore"
        ' UNION, not UNION ALL, so two identical rows from the branches collapse into one.
        sql &= vbCrLf & " UNION"
        sql &= vbCrLf & " SELECT      "
        sql &= vbCrLf & " FD.DataEmissione"
        sql &= vbCrLf & " , FD.numerofattura"
        sql &= vbCrLf & " , FD.Descrizione"
        sql &= vbCrLf & " , 0 AS ImportoDebito"
        sql &= vbCrLf & " , FP.DataPagamento"
        sql &= vbCrLf & " , SUM(FP.ImportoPagamento) AS ImportoPagamento"
        sql &= vbCrLf & " , FD.DataEmissione AS DataPagato"
        sql &= vbCrLf & " , 0 ImportoPagato"
        sql &= vbCrLf & " , FP.IdFornitore"
        sql &= vbCrLf & " FROM     ClientiCrediti AS FD "
        ' The inner join keeps only debts that have at least one incasso; amounts are summed per
        ' invoice and DataPagamento.
        sql &= vbCrLf & " INNER Join  ClientiIncassi FP ON  FD.idDebito = FP.idDebito "
        sql &= vbCrLf & " WHERE        (FP.IdFornitore = @IdFornitore)"
        sql &= vbCrLf & " GROUP BY FD.DataEmissione, FD.numerofattura, FD.Descrizione, FP.DataPagamento, FP.IdFornitore"
        sql &= vbCrLf & " UNION"
        sql &= vbCrLf & " SELECT      "
        sql &= vbCrLf & " FD.DataEmissione"
        sql &= vbCrLf & " , FD.numerofattura"
        sql &= vbCrLf & " , FD.Descrizione"
        sql &= vbCrLf & " , 0 AS ImportoDebito"
        sql &= vbCrLf & " , FD.DataEmissione AS DataPagamento"
        sql &= vbCrLf & " , 0 ImportoPagamento"
        sql &= vbCrLf & " , FR.DataPagato"
        sql &= vbCrLf & " ,  SUM(FR.ImportoPagato) AS ImportoPagato"
        sql &= vbCrLf & " , FR.IdFornitore"
        ' Instalment receipts are summed per invoice and DataPagato, so two receipts on the same
        ' day show as one row.
        sql &= vbCrLf & " FROM   ClientiRateIncassi  FR    "
        sql &= vbCrLf & " INNER Join ClientiCrediti AS FD  ON FD.IdDebito = FR.IdDebito"
        sql &= vbCrLf & " WHERE        (FR.IdFornitore = @IdFornitore)"
        sql &= vbCrLf & " GROUP BY FD.DataEmissione, FD.numerofattura, FD.Descrizione,  FR.IdFornitore"
        sql &= vbCrLf & " , FR.DataPagato"
        ' For one emission date the debt row sorts first, since any positive ImportoDebito beats
        ' the 0 of the other rows; e.g. 500, 0, 0, then payments by amount descending, then by
        ' DataPagato.
        sql &= vbCrLf & " ORDER BY DataEmissione, ImportoDebito desc, ImportoPagamento Desc, DataPagato "
        Dim cmd As SqlCommand = cs.CreateCommand
        Apri_Cs()

        Elenco = New DataTable
        cmd = cs.CreateCommand
        cmd.CommandText = sql
        ' The same parameter serves all three branches.
        cmd.Parameters.AddWithValue("@IdFornitore", VariabiliComuni.Id_Fornitore)
        StringaExportDataGrid1 = cmd.CommandText
        Elenco.Clear()
        Elenco.Load(cmd.ExecuteReader())

        cmd.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim mysource As New BindingSource(Elenco, Nothing)

        ' With Option Strict Off 0 and 1 convert to False and True: the grid is writable while
        ' being bound, then read-only again below.
        DataGrid1.ReadOnly = 0
        DataGrid1.DataSource = mysource


        If Not DataGrid1.DataSource Is Nothing Then
            For Each co As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell built from the existing
                ' one, keeping its text and style.
                co.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(co.HeaderCell)
                co.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, cmd)
        DataGrid1.ReadOnly = 1
        ' From here errors are skipped instead of reaching PROC_ERR, so a missing column index
        ' does not clear an already loaded grid.
        On Error Resume Next

        On Error Resume Next
        DataGrid1.Columns(0).Width = 70
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).Width = 250
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 90
        DataGrid1.Columns(6).Width = 70
        ' Index 8 is IDFornitore, kept in the data but hidden.
        DataGrid1.Columns(8).Visible = False

        DataGrid1.Columns(0).HeaderText = "DataEmissione"
        DataGrid1.Columns(1).HeaderText = "Nr. Fattura"
        DataGrid1.Columns(2).HeaderText = "Descrizione"
        DataGrid1.Columns(3).HeaderText = "Debito"
        DataGrid1.Columns(4).HeaderText = "Data Scad."
        DataGrid1.Columns(5).HeaderText = "Pagam.to"
        DataGrid1.Columns(6).HeaderText = "Data"
        DataGrid1.Columns(7).HeaderText = "Pagato"

        With DataGrid1
            For i = 3 To 3
                ' Columns 3, 5 and 7 are the three amounts; 1234.5 displays as 1,234.50 with the
                ' current culture's separators, and width 120 overrides the earlier 90.
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns(i).Width = 120
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            For i = 5 To 5
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns(i).Width = 120
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            For i = 7 To 7
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns(i).Width = 120
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i

            ' Every column is locked as well, on top of the grid-level ReadOnly.
            For i = 0 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next
        End With
        Exit Sub

PROC_ERR:
        ' Reached only from errors before the Resume Next switch; unbinding leaves an empty grid
        ' while the message shows the error text.
        DataGrid1.DataSource = Nothing
        MsgBox(Err.Description)

    End Sub
End Class
