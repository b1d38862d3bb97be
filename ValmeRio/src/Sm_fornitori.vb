' Shows, in a grid, the double-entry rows for one transaction number at one site, joined to
' currency, project, site, contact, account and group names. On load, a parameterized query uses
' the shared values N_transizione and Id_sede, fills the table Elenco and binds it through a
' BindingSource. Each column then gets an auto-filter header, and Ridimensiona hides, names, sizes
' and formats columns by position. Clicking the grid stores the scroll start and current row,
' which Ridimensiona uses to restore a selection. F12 resets every row to the template height, and
' closing the form calls Back_Form.
Option Strict Off
Option Explicit On

Friend Class Sm_fornitori
	Inherits System.Windows.Forms.Form
	Dim Command As New SqlClient.SqlCommand
	Dim PosStart1, PosDgv1 As Double
	Dim StringaExportDataGrid1 As String
	Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	Private Sub Sm_fornitori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' A failing statement, including the connection or the query, stops loading and the error
		' is shown.
		On Error GoTo ErroreCaricamento
		TblInput = "select "
		TblInput += " P.IDTransazione,"
		TblInput += " P.NumeroTransazione,"
        TblInput += " Z.dettagli, "
        TblInput += " C.nomeconto, "
        TblInput += " D.NomeSocietà, "
		TblInput += " P.Description, "
		TblInput += " P.IdValuta, "
		TblInput += " V.Descrizione, "
		TblInput += " P.ImportoDepositi, "
		TblInput += " P.ImportoPrelievi, "
		TblInput += " P.EuroDepositi, "
		TblInput += " P.EuroPrelievi, "
		TblInput += " P.IdProgetto, "
		TblInput += " Progetti.TitoloBreve as Progetto, "
		TblInput += " (P.spunta) as Spunta, "
		TblInput += " P.IdSede, "
		TblInput += " E.Città, "
		TblInput += " P.DataTransazione, "
		TblInput += " P.DataReport, "
		TblInput += " P.TipoIva, "
		TblInput += " P.NumeroFattura "
		TblInput += " FROM "
		' The four opening parentheses match the closing ones after the valute, Progetti,
		' ElencoSedi and contatti joins. Adding a join inside this nesting needs one more pair,
		' while Conti and gruppicoge are appended outside it.
		TblInput += " (((("
        TblInput += " PartitaDoppia AS P LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        TblInput += " ) " 'Chiusura primo livello
        TblInput += " LEFT JOIN Progetti  ON P.IdProgetto = Progetti.ID"
        TblInput += " ) " 'Chiusura livello progetti
        TblInput += " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede"
        TblInput += " )" 'Chiusura livello Elenco Sedi
        TblInput += " LEFT JOIN contatti AS D ON P.idcontatto = D.idcontatto"
        TblInput += " )" 'Chiusura livello contatti
        TblInput += " LEFT JOIN Conti AS C ON P.idconto = C.Idconto "
        TblInput += " LEFT JOIN gruppicoge AS Z ON P.Idgruppo = Z.Idgruppo "
        TblInput += " where "
		TblInput += " P.NumeroTransazione="
		TblInput += "@NumeroTransazione"
		TblInput += " and P.idsede = "
		TblInput += "@IdSede"
		TblInput += " ORDER BY P.DataTransazione, "
		TblInput += " P.NumeroTransazione"
		' Apri_Cs runs before cs.CreateCommand, so cs must be ready by then or the error handler
		' shows the message.
		Call Apri_Cs()
		Elenco = New DataTable
		Command = cs.CreateCommand
		Command.CommandText = TblInput
		' The values travel as parameters, so the SQL text keeps only the @NumeroTransazione and
		' @IdSede placeholders.
		Command.Parameters.AddWithValue("@NumeroTransazione", N_transizione)
		Command.Parameters.AddWithValue("@IdSede", Id_sede)
		StringaExportDataGrid1 = Command.CommandText
		Elenco.Clear()
		Elenco.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim bsBs As BindingSource = New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bsBs
		If Not DataGrid1.DataSource Is Nothing Then
			Dim Col As DataGridViewColumn
			For Each Col In DataGrid1.Columns
				' Each existing header cell is wrapped rather than replaced, so it keeps its text
				' and gains an auto-filter drop-down.
				Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
				Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		' 19 is the same height that F12 restores in DataGrid1_KeyUp.
		DataGrid1.RowTemplate.Height = 19
		Call Cs_close(cs, Command)
		DataGrid1.ReadOnly = True
		' From here on, errors are ignored, so a failure in Ridimensiona leaves the grid loaded
		' rather than showing a message.
		On Error Resume Next
		Call Ridimensiona()
		Exit Sub
ErroreCaricamento:
		MsgBox(Err.Description)
	End Sub
	''' <summary>
	''' Column indexes follow the order of the select list: 0 IDTransazione, 2 dettagli, 8 to 11 the
	''' four amounts, 19 TipoIva, 20 NumeroFattura. Reordering the query shifts every setting here,
	''' and with errors ignored, a missing index is skipped silently.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next
		DataGrid1.Columns(0).Visible = False
		Dim ultimacolonna As Integer = DataGrid1.Columns.Count - 1
		For i = 0 To ultimacolonna
			DataGrid1.Columns(i).ReadOnly = True
		Next
		DataGrid1.Columns(1).Visible = False
		DataGrid1.Columns(2).Width = 200
		DataGrid1.Columns(2).HeaderText = "Budget Item"
		DataGrid1.Columns(3).Width = 200
		DataGrid1.Columns(3).HeaderText = "Conto"
		DataGrid1.Columns(4).Width = 200
		DataGrid1.Columns(5).Width = 200
		DataGrid1.Columns(6).Visible = False
		DataGrid1.Columns(7).Width = 70
		DataGrid1.Columns(8).Width = 120
		DataGrid1.Columns(9).Width = 120
		DataGrid1.Columns(10).Width = 120
		DataGrid1.Columns(11).Width = 120
		DataGrid1.Columns(12).Visible = False
		DataGrid1.Columns(13).Width = 100
		DataGrid1.Columns(14).Width = 390
		DataGrid1.Columns(14).Visible = False
		DataGrid1.Columns(14).Visible = False
		DataGrid1.Columns(15).Visible = False
		DataGrid1.Columns(16).Visible = False
		DataGrid1.Columns(17).Width = 80
		DataGrid1.Columns(18).Width = 80
		DataGrid1.Columns(19).Width = 390
		DataGrid1.Columns(19).HeaderText = "Iva"
		DataGrid1.Columns(20).HeaderText = "Pr.Iva"
		DataGrid1.Columns(20).Width = 100
		' This runs after the 120 widths above, so the four amount columns end up 100 wide,
		' right-aligned. Under comma grouping, 1234.5 shows as 1,234.50.
		For i = 8 To 11
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).Width = 100
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		' PosStart1 and PosDgv1 are set only by DataGrid1_Click. They hold the scroll start and
		' the row index to select again.
		If Not IsNothing.IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
	End Sub

	Private Sub Sm_fornitori_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Call Back_Form()
	End Sub

	Private Sub DataGrid1_Click(sender As Object, e As EventArgs) Handles DataGrid1.Click
		On Error Resume Next
		' The stored positions are left unchanged when IsNt reports on the row count.
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
	End Sub

    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' Every other key does nothing here.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
End Class
