' Maintains the pending debit-note items of the current project (NoteDiDebito rows with IDNota 0
' or null) and posts the selected ones as one numbered note. Load fills the grids through
' Ridimensiona, loads the account and reporting-period combos and proposes the latest pending
' date. The date fields then call Riesegui, which reloads both grids up to the day after the issue
' date. The entry fields chain by focus from DCBItem through the three amount boxes to Ref_Nr,
' whose Enter saves through Salvataggio. Command2 validates the issue date and runs
' MemorizzaContabilità, which writes partitadoppia lines and rebuilds the NotaDebitoDef view, and
' only then prints that view.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ADODB


Partial Friend Class NoteDebitoProgetto
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Per-date totals of pending amounts, loaded by Ridimensiona and Riesegui and bound to
	''' DataGrid1. Its columns are DataTransazione and the unnamed sum.
	''' </summary>
	Public WithEvents Elenco As New System.Data.DataTable
	''' <summary>
	''' Pending items of the project, bound to DataGrid2. Its column order is the SELECT list order,
	''' which Ridimensiona styles by index.
	''' </summary>
	Public WithEvents NoteDebito As New System.Data.DataTable
	Dim Valore_Data As String
	''' <summary>
	''' SQL text of the last load of DataGrid1 and, in the next field, of DataGrid2. Both are stored
	''' again on every reload.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' Reused for every grid query. It is recreated from cs.CreateCommand and disposed after each
	''' load.
	''' </summary>
	Dim Command As New SqlClient.SqlCommand
	Dim Risultato_Data As Boolean
	''' <summary>
	''' First visible row and current row of DataGrid1, with PosStart2 and PosDgv2 doing the same
	''' for DataGrid2. They are saved before a reload so that scrolling and selection can be
	''' restored afterwards.
	''' </summary>
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
	Dim PosStart2 As Double
	Dim PosDgv2 As Double
	''' <summary>
	''' Scratch date for validation, also passed to LeggiDataNotaDebito and ControllaDataNotaDebito.
	''' </summary>
	Dim DateControllo As Date
	''' <summary>
	''' Counter-account that Salvataggio gives to every new item, read once on Load through
	''' IdContoLeggiRecupero.
	''' </summary>
	Dim C_ContoRecupero As Double
	''' <summary>
	''' Progress-bar accumulator for MemorizzaContabilità, reset to 0 when that routine starts.
	''' </summary>
	Dim PP As Double
	''' <summary>
	''' idprogettoadmin of the item being edited. Salvataggio writes it and resets it to 0 after
	''' each save.
	''' </summary>
	Dim C_Contatto As Double
	Dim DataNota As String
	''' <summary>
	''' Exclusive upper bound on DataTransazione, normally the day after a date field. DateSerial
	''' rolls the extra day over, so day 31 of a 31-day month plus one becomes day 1 of the next
	''' month.
	''' </summary>
	Dim DataComodo As Date
	''' <summary>
	''' idAutoNumber of the item loaded by a double-click. A value of 0 makes Salvataggio insert a
	''' new row instead of updating.
	''' </summary>
	Dim Id_Riga As Integer
	''' <summary>
	''' Ids of the items that Command8 re-dates, sized from the recordset count.
	''' </summary>
	Dim NumeroAutonumber() As Integer
	''' <summary>
	''' Note number from AggiornaProgressivoNotaDebito. It is written into IDNota and into the
	''' Ref_Nr text of each posted line.
	''' </summary>
	Dim NrNota As Double
	''' <summary>
	''' Transaction number from AggiornaProgressivoPrimaNotaserie, shared by both partitadoppia
	''' lines of every item posted in one run.
	''' </summary>
	Dim iii As Double
	''' <summary>
	''' Scratch text passed through ControllaVirgola before an amount is formatted.
	''' </summary>
	Dim ImportoConVirgola As String
	''' <summary>
	''' Budget-item account of the entry being edited, set from DCBItem or from a double-clicked
	''' row. Salvataggio does nothing while IsNt holds for it.
	''' </summary>
	Dim C_Conto As Double
	''' <summary>
	''' Exclusive upper bound on DataTransazione set by Riesegui and also applied by Ridimensiona.
	''' Until the first Riesegui it is unset and Ridimensiona shows all pending items.
	''' </summary>
	Dim DataFiltro As Date
	Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

	Private Sub Salva_Xls_Fattura()
		' Calls CloseExcel with any error it raises ignored.
		On Error Resume Next

		CloseExcel()

		On Error Resume Next

		Exit Sub
		Resume Next
	End Sub

	Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
		' Takes the committed account into C_Conto and shows the item's display text. Focus moves
		' on to QuotaForfait only when IsNt does not hold for the account.
		If DCBItem.SelectedValue Is Nothing Then Exit Sub
		C_Conto = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
		If IsNt(C_Conto) = False Then
			QuotaForfait.Focus()
		End If
	End Sub

	Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		' Selects the whole text so that typing replaces the previous account name.
		DCBItem.Select(0, Len(DCBItem.Text))
	End Sub

	Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		' Enter (13) or Tab (9) advances to QuotaForfait, but only once an account is held in
		' C_Conto.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If IsNt(C_Conto) = False Then
				QuotaForfait.Focus()
			End If
		End If
	End Sub

	Private Sub DCInterim_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCInterim.SelectionChangeCommitted
		' Choosing a reporting period checks its date against the project's validity dates,
		' reloads the grids and fills a blank issue date from the period.
		If DCInterim.SelectedValue Is Nothing Then Exit Sub
		DateControllo = DCInterim.Text()
		If IsDate(DateControllo) = False Then
			Valore_Data = DateControllo
			FormatData(Valore_Data, Risultato_Data)
			DCInterim.Text = Valore_Data
		End If

		' Keeps only the date part of the chosen period.
		DateControllo = DateSerial(Year(CDate(DCInterim.Text)), Month(CDate(DCInterim.Text)), Day(CDate(DCInterim.Text)))
		' A false DataValiditaProgetto result only warns. The period stays selected and processing
		' continues.
		If IsDate(DCInterim.Text) = True And DataValiditaProgetto(CDate(DCInterim.Text), Id_Progetto) = False Then
			MsgBox(S_NonElDate, MsgBoxStyle.Critical)
		End If

		' Riesegui replaces this bound with the day after DataEmissione before it queries.
		DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
		Riesegui()

		' A blank issue date takes the period date, then focus moves to the issue date for
		' confirmation.
		If IsNt(DataEmissione.Text) = True Then DataEmissione.Text = DCInterim.Text
		DataEmissione.Focus()
	End Sub

	Private Sub DCInterim_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCInterim.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			' Unlike choosing from the list, typing a period and pressing Enter or Tab also copies
			' it to DataFine, provided it is a date.
			If IsDate(DCInterim.Text) = True Then
				DataFine.Text = DCInterim.Text
				If IsDate(DataFine.Text) = False Then
					Valore_Data = DataFine.Text
					FormatData(Valore_Data, Risultato_Data)
					DataFine.Text = Valore_Data
				End If
				If IsDate(DCInterim.Text) = True And DataValiditaProgetto(CDate(DCInterim.Text), Id_Progetto) = False Then
					MsgBox(S_NonElDate, MsgBoxStyle.Critical)
				End If
				If IsNt(DataEmissione.Text) = True Then DataEmissione.Text = DCInterim.Text
				DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
				Riesegui()
				DataEmissione.Focus()
			End If
		End If
	End Sub

	Private Sub Azzera()
		' Clears the entry fields after a delete or a posted note. Command2 stays disabled until
		' an issue date is confirmed again.
		Command2.Enabled = False
		Command2.Enabled = False
		QuotaForfait.Text = "0,00"
		ImponibileForfait.Text = "0,00"
		ImportoForfait.Text = "0,00"
		Ref_Nr.Text = ""
		C_Conto = 0
	End Sub

	Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
		' A click in the Seleziona column writes the check state to the database for the current
		' row, then reloads the grid and restores the position. Clicks in any other column are
		' ignored.
		On Error Resume Next
		Dim Colonna As String

		If DataGrid1 Is Nothing Then
			Exit Sub
		End If

		If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub

		'andiamo a mettere il nome della collona in Colonna
		Colonna = DataGrid1.Columns(e.ColumnIndex).Name

		'se il nome della colonna e' seleziona
		If LCase(Colonna) <> "seleziona" Then
			Exit Sub
		End If

		Dim x As Integer
		' ControllaCheckCell gives the value written to Seleziona. The row is found through its
		' idAutoNumber cell.
		x = ControllaCheckCell(DataGrid1, e.ColumnIndex)

		' Saved before Ridimensiona rebinds the grid, because rebinding resets scrolling and
		' selection.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		sql = "update " & "NoteDiDebito set Seleziona= " & x
		sql = sql & vbCrLf & " where " & " idAutoNumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idAutoNumber").Value
		EseguiSqlComm(sql)
		On Error Resume Next
		Ridimensiona()

		On Error Resume Next
		' Clears the default first-row selection, then scrolls back and reselects the remembered
		' row. Errors from out-of-range indexes are ignored.
		DataGrid1.Rows(0).Selected = False
		If IsNt(PosDgv1) = False Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
	End Sub

	Private Sub Ridimensiona()
		' Rebuilds both grids for the current project from pending items, limited by DataFiltro
		' once Riesegui has set it. It then applies the column layout and the translated headers.
		On Error Resume Next
		sql = "Select "
		sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber,"
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  IDNota,"
		' A ticked Seleziona is stored as 1 or -1 (Salvataggio inserts -1, clicks write 1), so
		' both map to a checked bit. For example, -1 shows ticked, while 0 or null shows empty.
		sql = sql & vbCrLf & " CAST(CASE WHEN NoteDiDebito.Seleziona=1 or NoteDiDebito.Seleziona=-1 THEN 1 ELSE 0 END AS BIT) as Seleziona,"
		sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
		sql = sql & vbCrLf & "  conti.nomeconto,"
		sql = sql & vbCrLf & "  NoteDiDebito.IDContocp,"
		sql = sql & vbCrLf & "  conti1.nomeconto as NomeContoCp,"
		sql = sql & vbCrLf & "  DataTransazione,"
		sql = sql & vbCrLf & "  QuotaForfait,"
		sql = sql & vbCrLf & "  EuroImponibile,"
		sql = sql & vbCrLf & "  EuroDepositi,"
		sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
		sql = sql & vbCrLf & "  conti.idprogetto "
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  inner join progetti "
		sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
		sql = sql & vbCrLf & "  inner join conti as conti1 "
		sql = sql & vbCrLf & "  on conti1.idconto = notedidebito.idcontocp "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
		' DataFiltro <> Nothing compares against the default Date value, so the bound is left out
		' only until Riesegui assigns one.
		If DataFiltro <> Nothing Then sql = sql & vbCrLf & "  and DataTransazione < " & StringaData(DataFiltro)
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  conti.nomeconto"
		Apri_Cs()
		' A new DataTable is created on each load, so the old binding is dropped rather than
		' merged.
		NoteDebito = New System.Data.DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid2 = Command.CommandText
		NoteDebito.Clear()
		NoteDebito.Load(Command.ExecuteReader)

		Command.Dispose()

		DataGrid2.InitializeLifetimeService()
		Dim bsc As BindingSource = New BindingSource(NoteDebito, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = bsc

		If Not DataGrid2.DataSource Is Nothing Then
			For Each c As System.Windows.Forms.DataGridViewColumn In DataGrid2.Columns
				' Each header becomes an auto-filter header cell wrapping the existing one. This
				' is redone after every rebind because setting DataSource generates new columns.
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid2.RowTemplate.Height = 19
		' Closes the connection opened by Apri_Cs once the reader has been fully loaded into the
		' table.
		Cs_close(cs, Command)
		DataGrid2.ReadOnly = True

		On Error Resume Next
		' One row per DataTransazione with the sum of EuroDepositi. It uses the same project,
		' pending and DataFiltro conditions as the item list, so DataGrid1 totals match DataGrid2.
		' For example, items of 100 and 50 on one date give a single row of 150.
		sql = "Select "
		sql = sql & vbCrLf & "  DataTransazione,"
		sql = sql & vbCrLf & "  sum (EuroDepositi)"
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
		If DataFiltro <> Nothing Then sql = sql & vbCrLf & "  and DataTransazione < " & StringaData(DataFiltro)
		sql = sql & vbCrLf & "  group by "
		sql = sql & vbCrLf & "  DataTransazione"
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  DataTransazione"
		Apri_Cs()
		Elenco = New System.Data.DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		Elenco.Clear()
		Elenco.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim bsd As BindingSource = New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bsd

		If Not DataGrid1.DataSource Is Nothing Then
			For Each c As System.Windows.Forms.DataGridViewColumn In DataGrid1.Columns
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)
		DataGrid1.ReadOnly = True

		For i = 0 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).ReadOnly = True
		Next
		For i = 0 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).ReadOnly = True
		Next

		' These indexes follow the SELECT list above: 0 idAutoNumber, 4 IDConto, 6 IDContocp and
		' 13 idprogetto are hidden, 8 is DataTransazione and 9 to 11 are the amounts. Reordering
		' the SELECT columns shifts all of them.
		DataGrid2.Columns(0).Visible = False
		DataGrid2.Columns(1).Width = 200
		DataGrid2.Columns(2).Width = 80
		DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid2.Columns(3).Width = 60
		DataGrid2.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		DataGrid2.Columns(4).Visible = False
		DataGrid2.Columns(5).Width = 150
		DataGrid2.Columns(6).Visible = False
		DataGrid2.Columns(7).Width = 150
		DataGrid2.Columns(8).Width = 100
		DataGrid2.Columns(9).Width = 70
		DataGrid2.Columns(10).Width = 100
		DataGrid2.Columns(11).Width = 100
		DataGrid2.Columns(12).Width = 300
		DataGrid2.Columns(13).Visible = False

		DataGrid2.Columns(1).HeaderText = "Progetto"
		DataGrid2.Columns(2).HeaderText = "N.Nota"
		DataGrid2.Columns(3).HeaderText = "Emetti"
		DataGrid2.Columns(5).HeaderText = "Budget Item "
		DataGrid2.Columns(7).HeaderText = "Budget Item " & vbCrLf & " C/partita"
		DataGrid2.Columns(8).HeaderText = "Data Nota "
		DataGrid2.Columns(9).HeaderText = " Quota" & vbCrLf & "forfait"
		DataGrid2.Columns(10).HeaderText = "Imponibile" & vbCrLf & "forfait"
		DataGrid2.Columns(11).HeaderText = "Importo"
		DataGrid2.Columns(12).HeaderText = "Descrizione "
		' The quota, imponibile and importo columns are right-aligned with a thousands separator
		' and two decimals.
		For i = 9 To 11
			DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
		Next

		DataGrid2.Columns(0).Width = 120
		DataGrid2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		For i = 2 To 2
			DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next


		DataGrid1.Columns(0).Width = 88
		DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		For i = 2 To 2
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).Width = 100
		Next
		For i = 1 To 1

			' Column 1 of DataGrid1 is the summed EuroDepositi, so it gets the same number format
			' as the item amounts.
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
		Next

		On Error Resume Next
		' Same restore of scroll position and selection as after a click, using the saved
		' PosStart1 and PosDgv1.
		DataGrid1.Rows(0).Selected = False
		If IsNt(PosDgv1) = False Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
		' The captions set above then pass through the grid translation routine.
		TraduciFormDataGrid_NoteDebitoProgetto()
	End Sub


	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Deletes the item loaded by a double-click after confirmation, then reloads and clears
		' the entry fields. With no row loaded it does nothing.
		If IsNt(Id_Riga) Then Exit Sub
		On Error Resume Next
		If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

			On Error Resume Next
			sql = "delete "
			sql = sql & vbCrLf & "  from NoteDiDebito where idAutoNumber=" & Id_Riga
			EseguiSqlComm(sql)
			' Resetting Id_Riga keeps the next save from targeting the deleted idAutoNumber.
			Id_Riga = 0
			Riesegui()
			Azzera()
		End If
	End Sub


	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' Posts the selected items as a debit note and prints it. The issue date must be a date
		' strictly after F_DataBilancio, the period and DataFine must be dates, and
		' ControllaDataNotaDebito must not reject the issue date. If any check fails, Errore is
		' set and nothing is written.
		If IsNt(Id_Progetto) Or IsNt(DataFine) Then Exit Sub
		If IsDate(DataEmissione.Text) = False Then
			Errore = True
			Exit Sub
		Else
			If CDate(DataEmissione.Text) <= F_DataBilancio() Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DataEmissione.Focus()
				Exit Sub
			End If

		End If
		If IsDate(DCInterim.Text) = False Then
			Errore = True
			MsgBox(S_WrongDate)
			DCInterim.Focus()
			Exit Sub
		ElseIf IsDate(DataFine.Text) = False Then
			Errore = True
			Exit Sub
		End If

		DateControllo = DataEmissione.Text
		' The issue date is checked again here, right before posting.
		If ControllaDataNotaDebito(DateControllo) = True Then
			MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
			' The field gets the date proposed by LeggiDataNotaDebito, so the user can confirm it
			' and press again.
			DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
			Errore = True
			Exit Sub
		End If

		' Upper bound for MemorizzaContabilità, which includes items dated up to DataFine itself.
		' For example, DataFine on day 30 gives < day 31.
		DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
		Errore = False

		' MemorizzaContabilità sets Errore when no selected item qualifies, and the report is then
		' skipped.
		MemorizzaContabilità()
		If Errore = True Then Exit Sub

		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The report reads the NotaDebitoDef view that MemorizzaContabilità has just recreated, so
		' it must run after posting.
		AccessReport(Percorso_db, "NotaDebitoDef", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Errore = False Then
			Azzera()
			Me.Close()
		End If

	End Sub

	Private Sub Command2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Enter
		' Entering the post button with an empty item grid shows a warning, sends focus back to
		' DataFine and disables the button.
		If IsNt(DataGrid2.Rows.Count) Then
			MsgBox(S_NoRcd, MsgBoxStyle.OkOnly)
			DataFine.Focus()
			Command2.Enabled = False
		End If
	End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Me.Close()
	End Sub


	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		' Groups pending dates. With delete rights and confirmation, every pending item of the
		' project dated up to DataFine is re-dated to DataFine, so DataGrid1 shows a single total
		' for them.
		If AB_Cancella = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		Else
			If MsgBox(S_SicSostituire, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
				Exit Sub
			End If
		End If


		DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
		sql = "select NoteDiDebito.idautonumber  "
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  inner join progetti "
		sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  DataTransazione < " & StringaData(DataComodo)

		Dim Z As Integer
		' A keyset cursor makes RecordCount known after MoveLast, and the array gets one slot per
		' row. For example, 3 items give indexes 0 to 2.
		rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			rrcd1.MoveLast()
			ReDim NumeroAutonumber((rrcd1.RecordCount) - 1)
			rrcd1.MoveFirst()
			i = 0
			Do While Not rrcd1.EOF
				NumeroAutonumber(i) = rrcd1.Fields("IdAutonumber").Value
				i = i + 1
				rrcd1.MoveNext()
			Loop
			For Z = 0 To i - 1
				If IsNt(NumeroAutonumber(Z)) = False Then
					' The date is written as year-month-day built from its parts without zero
					' padding; month 3 and day 5 appear as -3-5 after the year.
					sql = "update  NoteDiDebito set DataTransazione = '" & Year(CDate(DataFine.Text)) & "-" & Month(CDate(DataFine.Text)) & "-" & Day(CDate(DataFine.Text)) & "' where idautonumber = " & NumeroAutonumber(Z)
					' From here on, a failing update shows its message and the loop resumes with
					' the next id.
					On Error GoTo Errore_Conversione
					EseguiSqlComm(sql)
				End If
			Next Z
		End If

		rrcd1.Close()
		Riesegui()
		Exit Sub

Errore_Conversione:
		MsgBox(Err.Description)
		Resume Next
	End Sub

	Private Sub Carica_DateReport()
		' Fills DCInterim with the project's 'Report' periods whose IdData is before or equal to
		' the project's IdDateEnd or IdDateProroga, ordered by Periodo. It then clears the text so
		' that no period is preselected.
		Me.Cursor = System.Windows.Forms.Cursors.Default

		sql = "SELECT Periodo, IdData, DateReport.ID, KindOfReport "
		sql = sql & vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID "
		sql = sql & vbCrLf & " WHERE (((DateReport.IdData)<[progetti].[IdDateProroga]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
		sql = sql & vbCrLf & " OR (((DateReport.IdData)<[progetti].[IdDateEnd]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
		sql = sql & vbCrLf & " OR (((DateReport.IdData)=[progetti].[IdDateEnd]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
		sql = sql & vbCrLf & " OR (((DateReport.IdData)=[progetti].[IdDateProroga]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report'))"
		sql = sql & vbCrLf & " ORDER BY DateReport.Periodo"
		CaricaCB(DCInterim, sql, "IdData", "Periodo")
		On Error Resume Next
		DCInterim.Text = ""
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub DataEmissione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataEmissione.Enter
		' Proposes an issue date from LeggiDataNotaDebito for DateControllo. Posting is disabled
		' until the date is confirmed with Enter or Tab.
		DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
		Command2.Enabled = False
		With DataEmissione
			.Select(0, Len(.Text))
		End With

	End Sub

	Private Sub DataEmissione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataEmissione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			If IsNt(DataEmissione.Text) = True Then
				Exit Sub
			End If

			' Posting stays disabled until every check below passes.
			Command2.Enabled = False

			DataNota = DataEmissione.Text

			' The closing-date, ControllaDate and note-date checks run on every confirmed date.
			' FormatData is applied first only when the text is not already a date.
			Valore_Data = DataNota
			If IsDate(DataNota) = False Then
				FormatData(Valore_Data, Risultato_Data)
				If Risultato_Data = False Or IsDate(Valore_Data) = False Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					DataEmissione.Focus()
					Exit Sub
				End If
			End If
			DateControllo = CDate(Valore_Data)
			' A date equal to F_DataBilancio is rejected, as are earlier dates.
			If DateControllo <= F_DataBilancio() Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DataEmissione.Focus()
				Exit Sub
			End If
			If ControllaDate(DateControllo, DateControllo, Id_Progetto, Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DataEmissione.Focus()
				Exit Sub
			End If
			' When ControllaDataNotaDebito objects, the field gets the proposed date, and posting
			' is still enabled with that date.
			If ControllaDataNotaDebito(DateControllo) = True Then
				MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
				DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
			Else
				DataEmissione.Text = Valore_Data
			End If
			Command2.Enabled = True
			Command2.Focus()
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub


	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		With DataFine
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		' Confirms DataFine on Enter only, since Tab is not handled here. The text goes through
		' Formatta_data into Val_Data; when accepted it is copied to DCInterim, the grids are
		' reloaded and focus moves to the period. The local Risultato_Data hides the form field of
		' the same name.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Risultato_Data As Boolean


		If KeyAscii = 13 Then
			If IsNt(DataFine.Text) = False Then
				Val_Data = DataFine.Text
				Formatta_data(Val_Data, Risultato_Data)
				If Risultato_Data Then

					DateControllo = CDate(Val_Data)
					DataFine.Text = Val_Data
					DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)

					DCInterim.Text = DataFine.Text

					DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
					Riesegui()
					DCInterim.Focus()
				End If
			End If
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	Private Sub Riesegui()
		' Reloads both grids up to the issue date and keeps that bound in DataFiltro for later
		' calls to Ridimensiona.
		If IsDate(DataComodo) = False Then
			Exit Sub
		End If

		sql = "Select "
		sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber,"
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  IDNota,"
		sql = sql & vbCrLf & "  NoteDiDebito.Seleziona,"
		sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
		sql = sql & vbCrLf & "  conti.nomeconto,"
		sql = sql & vbCrLf & "  NoteDiDebito.IDContocp,"
		sql = sql & vbCrLf & "  conti1.nomeconto as NomeContoCp,"
		sql = sql & vbCrLf & "  DataTransazione,"
		sql = sql & vbCrLf & "  QuotaForfait,"
		sql = sql & vbCrLf & "  EuroImponibile,"
		sql = sql & vbCrLf & "  EuroDepositi,"
		sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
		sql = sql & vbCrLf & "  conti.idprogetto "
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  inner join progetti "
		sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
		sql = sql & vbCrLf & "  inner join conti as conti1 "
		sql = sql & vbCrLf & "  on conti1.idconto = notedidebito.idcontocp "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
		sql = sql & vbCrLf & "  and "
		' The bound is always DataEmissione.Text plus one day, replacing whatever DataComodo held.
		' For example, an issue on day 15 keeps items dated through day 15.
		DataComodo = DateSerial(Year(CDate(DataEmissione.Text)), Month(CDate(DataEmissione.Text)), Day(CDate(DataEmissione.Text)) + 1)
		sql = sql & vbCrLf & "  datatransazione < " & StringaData(DataComodo)
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  conti.nomeconto"
		Apri_Cs()
		NoteDebito = New System.Data.DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid2 = Command.CommandText
		NoteDebito.Clear()
		NoteDebito.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGrid2.InitializeLifetimeService()
		Dim bscd As BindingSource = New BindingSource(NoteDebito, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = bscd

		If Not DataGrid2.DataSource Is Nothing Then
			For Each c As System.Windows.Forms.DataGridViewColumn In DataGrid2.Columns
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid2.RowTemplate.Height = 19
		Cs_close(cs, Command)
		DataGrid2.ReadOnly = True

		' Errors from here on are ignored for the rest of the procedure.
		On Error Resume Next
		sql = "Select "
		sql = sql & vbCrLf & "  DataTransazione,"
		sql = sql & vbCrLf & "  sum (EuroDepositi)"
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  DataTransazione < " & StringaData(DataComodo)
		sql = sql & vbCrLf & "  group by "
		sql = sql & vbCrLf & "  DataTransazione"
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  DataTransazione"
		Apri_Cs()
		Elenco = New System.Data.DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		Elenco.Clear()
		Elenco.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim bsed As BindingSource = New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bsed

		If Not DataGrid1.DataSource Is Nothing Then
			For Each c As System.Windows.Forms.DataGridViewColumn In DataGrid1.Columns
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)
		DataGrid1.ReadOnly = True

		On Error Resume Next
		' From now on, Ridimensiona calls made after clicks keep this same bound.
		DataFiltro = DataComodo
		' Ridimensiona reloads the grids with the same date bound and reapplies column widths,
		' headers and formats.
		Ridimensiona()
	End Sub

	Private Sub DataGrid2_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
		' Loads the double-clicked item into the entry fields and sets Id_Riga, so the next save
		' updates that row instead of inserting. The account text is read back from conti as
		' contoreport plus nomeconto, and errors while reading cells are ignored.
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = DataGrid2.CurrentRow.Index
		On Error Resume Next
		Id_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value

		Ref_Nr.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("descrizione").Value

		' Amounts are shown with two decimals, matching how Salvataggio writes them back.
		QuotaForfait.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("quotaForfait").Value, 2)

		ImponibileForfait.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("EuroImponibile").Value, 2)

		ImportoForfait.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value, 2)

		If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettoadmin").Value) = False Then
			C_Contatto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettoadmin").Value
		End If

		C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
		If IsNt(C_Conto) = False Then
			DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Conto)
		End If
		DCBItem.Focus()
	End Sub

	Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
		On Error Resume Next

		If DataGrid2 Is Nothing Then
			Exit Sub
		End If
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = DataGrid2.CurrentRow.Index

		If eventArgs.KeyCode = Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next
		Else

			On Error Resume Next
			If IsNt(DataGrid2.Rows.Count) Then Exit Sub
			PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
			PosDgv2 = DataGrid2.CurrentRow.Index
			' Ctrl+S toggles the current row: it writes 1 when IsNt holds for its Seleziona value,
			' otherwise 0. It then reloads through Riesegui, which bounds by the issue date.
			If eventArgs.Control And eventArgs.KeyCode = Keys.S Then
				If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Seleziona").Value) = True Then
					sql = "update NoteDiDebito set Seleziona = 1 where " & " idautonumber=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
				Else
					sql = "update NoteDiDebito set Seleziona=0 where " & " idautonumber=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
				End If
				EseguiSqlComm(sql)
				Riesegui()
			End If
		End If

	End Sub
	Private Sub DataGrid2_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
		On Error Resume Next
		Dim Colonna As String

		If DataGrid2 Is Nothing Then
			Exit Sub
		End If

		If IsNt(DataGrid2.Rows.Count) = True Then Exit Sub

		'andiamo a mettere il nome della collona in Colonna
		Colonna = DataGrid2.Columns(e.ColumnIndex).Name

		'se il nome della colonna e' seleziona
		If LCase(Colonna) <> "seleziona" Then
			Exit Sub
		End If

		Dim x As Integer
		x = ControllaCheckCell(DataGrid2, e.ColumnIndex)
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = DataGrid2.CurrentRow.Index
		' A negative value from ControllaCheckCell is stored as 1, because MemorizzaContabilità
		' posts only rows with Seleziona = 1.
		If x < 0 Then
			x = 1
		End If
		sql = "update " & "NoteDiDebito set Seleziona = " & x & " where " & " idautonumber=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value

		' Runs directly on the ADO connection cn, then Ridimensiona reloads with the current
		' DataFiltro.
		cn.Execute(sql)
		On Error Resume Next
		Ridimensiona()
	End Sub

	Private Sub NoteDebitoProgetto_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Back_Form runs on every close, including the closes from Load when nothing is pending.
		TreatForms.Back_Form()
	End Sub

	Private Sub NoteDebitoProgetto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' Load order: translations, disabled posting and the recovery account come first. Then an
		' unbounded Ridimensiona runs (DataFiltro is still unset), followed by the account combo,
		' the periods and the latest pending date as DataFine.
		TraduciFormNoteDebitoProgetto()
		Command2.Enabled = False

		On Error Resume Next
		C_ContoRecupero = IdContoLeggiRecupero()


		Me.Cursor = System.Windows.Forms.Cursors.Default


		On Error Resume Next
		Ridimensiona()

		' Accounts whose IdChiave ends in .0 or .00 are left out of the combo.
		Stringa = " and not (IdChiave Like '%.0') " & " and not (IdChiave Like '%.00')"

		sql = "select "
		sql = sql & vbCrLf & " IdConto, "
		sql = sql & vbCrLf & " contoreport + ' ' + nomeconto as nomeconto,"
		sql = sql & vbCrLf & " IdProgetto,"
		sql = sql & vbCrLf & " IdGruppoCoge,"
		sql = sql & vbCrLf & " conti.IDTipoConto, "
		sql = sql & vbCrLf & " conti.idmastro  "
		sql = sql & vbCrLf & " from conti "
		sql = sql & vbCrLf & " WHERE "
		sql = sql & vbCrLf & " (conti.idprogetto = " & Id_Progetto & Stringa & ")"
		sql = sql & vbCrLf & " ORDER BY contoreport + ' ' + nomeconto "
		CaricaCB(DCBItem, sql, "NomeConto", "idconto")


		On Error Resume Next
		Carica_DateReport()

		sql = "Select "
		' Maximum date over the project's pending items. With no pending items the value is null
		' and DataFine keeps its text.
		sql = sql & vbCrLf & "  max(DataTransazione) as iddate "
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"

		rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd20.EOF Then
			MsgBox(S_NoRcd)
			Me.Close()
		Else
			rrcd20.MoveFirst()


			If IsNt((rrcd20.Fields("iddate").Value)) = False Then
				DataComodo = DateSerial(Year(CDate(rrcd20.Fields("iddate").Value)), Month(CDate(rrcd20.Fields("iddate").Value)), Day(CDate(rrcd20.Fields("iddate").Value)))
				DataFine.Text = DataComodo


			End If

		End If
		rrcd20.Close()
		DataFine.Focus()

		On Error Resume Next
		DateControllo = DataFine.Text

		' When the issue date is blank and DataFine holds a date, LeggiDataNotaDebito proposes one
		' from it.
		If IsNt(DataEmissione.Text) = True And IsNt(DateControllo) = False Then
			DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
		End If
		' An empty totals grid means there is nothing to post, so the form warns and closes.
		If IsNt(DataGrid1.Rows.Count) Then
			MsgBox(S_NoRcd)
			Me.Close()
		End If
Uscita:
		Exit Sub
		Resume Uscita
	End Sub

	Private Sub MemorizzaContabilità()
		' Fills the group and project columns, then handles each selected item: it writes IDNota
		' and registration data back to NoteDiDebito and appends two mirrored lines to
		' partitadoppia. It then rebuilds the NotaDebitoDef view, and Errore is True on return
		' when no item qualified.
		PP = 0
		' Copies idgruppocoge and IdProgetto from conti into every NoteDiDebito row, for both
		' idconto and idcontocp. Rows whose lookup is null keep their current value because of the
		' WHERE NOT ... IS NULL.
		sql = "Update NoteDiDebito Set IdGruppo = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto)"
		sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"

		cn.Execute(sql)

		sql = "Update NoteDiDebito Set IdGruppoCp = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp)"
		sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"

		cn.Execute(sql)


		sql = "Update NoteDiDebito Set IdProgetto = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto)"
		sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"

		cn.Execute(sql)

		sql = "Update NoteDiDebito Set IdProgettoCp = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp)"
		sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"

		cn.Execute(sql)

		' Site of the project, used for idsedecompetenza and idsedeamm on every line.
		C_SedeCompetenza = Sede_progetto(Id_Progetto)

		sql = "select TOP 100 PERCENT"
		sql = sql & vbCrLf & "  NoteDiDebito.IDNota, "
		sql = sql & vbCrLf & "  NoteDiDebito.IDConto, "
		sql = sql & vbCrLf & "  NoteDiDebito.IDContoCp, "
		sql = sql & vbCrLf & "  NoteDiDebito.IDGruppo, "
		sql = sql & vbCrLf & "  NoteDiDebito.IDGruppoCp, "
		sql = sql & vbCrLf & "  NoteDiDebito.DataTransazione,"
		sql = sql & vbCrLf & "  NoteDiDebito.NumeroTransazione,"
		sql = sql & vbCrLf & "  NoteDiDebito.IDSede, "
		sql = sql & vbCrLf & "  NoteDiDebito.QuotaForfait,"
		sql = sql & vbCrLf & "  NoteDiDebito.EuroImponibile,"
		sql = sql & vbCrLf & "  NoteDiDebito.EuroDepositi,"
		sql = sql & vbCrLf & "  NoteDiDebito.Descrizione,"
		sql = sql & vbCrLf & "  NoteDiDebito.Seleziona,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdValuta, "
		sql = sql & vbCrLf & "  NoteDiDebito.DataNotaDebito,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
		sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato,"
		sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber, "
		sql = sql & vbCrLf & "  notedidebito.idprogettoadmin "
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  where "
		' Only rows with Seleziona = 1 are posted, so a row saved with -1 shows as ticked in the
		' grid but is not matched until its check is written again. DataComodo here is the day
		' after DataFine, set by Command2_Click.
		sql = sql & vbCrLf & "  Seleziona = 1"
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  DataTransazione < " & StringaData(DataComodo)
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  NoteDiDebito.IDConto"

		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' Opened only as a target for AddNew; rows are not read from it.
		rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		Errore = False
		' With no qualifying item, Errore is set and the recordsets are closed before returning,
		' so Command2_Click skips the report.
		If rrcd0.EOF Then
			Errore = True
			Close_rrcd()
			Exit Sub
		End If
		rrcd0.MoveLast()
		' Progress step per item; for example, Maximum 100 and 4 items give 25.
		Passi = ProgressBar1.Maximum / rrcd0.RecordCount
		rrcd0.MoveFirst()
		ProgressBar1.Visible = True
		' iii and NrNota are fetched once, so every line of this run shares the same transaction
		' number and note number.
		AggiornaProgressivoPrimaNotaserie(iii)

		DateControllo = DataEmissione.Text
		AggiornaProgressivoNotaDebito(NrNota, DateControllo)

		Do While Not rrcd0.EOF
			' Items for which IsNt holds on eurodepositi are not posted and stay pending, but they
			' still advance the progress bar.
			If IsNt(rrcd0.Fields("eurodepositi").Value) = True Then
			Else
				' Marking the item with the note number takes it out of the pending list (IDNota 0
				' or null) on the next reload.
				rrcd0.Fields("IDNota").Value = NrNota
				rrcd0.Fields("DataNotaDebito").Value = DataEmissione.Text
				rrcd0.Fields("seleziona").Value = 0
				rrcd0.Fields("IdNumeroTransazioneRegistrato").Value = iii
				rrcd0.Fields("IdSedeRegistrato").Value = Id_SedeGlobale
				rrcd0.Update()
				rrcd4.AddNew()
				rrcd4.Fields("dataTransazione").Value = DataEmissione.Text
				' The description is cut to 60 characters. Ref_Nr reads "Nota debito ", then the
				' note number, a slash and the issue year; note 12 gives "Nota debito 12/"
				' followed by the year.
				rrcd4.Fields("Description").Value = Mid(Trim("" & rrcd0.Fields("descrizione").Value), 1, 60)
				rrcd4.Fields("Ref_Nr").Value = "Nota debito " & NrNota & "/" & Year(CDate(DataEmissione.Text))
				rrcd4.Fields("idContatto").Value = 0
				rrcd4.Fields("idprogettoadmin").Value = 0
				rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
				rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza
				rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

				' First line, on the counter-account. A positive amount goes to europrelievi. A
				' negative one is flipped and goes to eurodepositi, for example -150 gives
				' eurodepositi 150. An amount of zero sets no amount field. For IdValuta 1001 the
				' euro columns are used, otherwise the importo columns.
				If rrcd0.Fields("eurodepositi").Value > 0 Then
					If rrcd0.Fields("IdValuta").Value = 1001 Then
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
					Else
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value
						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = 0
					End If
				ElseIf rrcd0.Fields("eurodepositi").Value < 0 Then
					If rrcd0.Fields("IdValuta").Value = 1001 Then
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
						rrcd4.Fields("europrelievi").Value = 0
					Else
						rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = 0
					End If
				End If

				'PRIMA = LINEA
				rrcd4.Fields("idprogettoadmin").Value = 0
				' The first line books the counter-account idcontocp with its group. Its project
				' comes from Progetto_Collegato, and the rendiconto project is the form's project.
				rrcd4.Fields("idconto").Value = rrcd0.Fields("idcontocp").Value
				rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("idGruppocp").Value
				rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
				rrcd4.Fields("DataReport").Value = DCInterim.Text
				rrcd4.Fields("idsede").Value = Id_SedeGlobale
				rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
				rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
				rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza
				rrcd4.Fields("numerotransazione").Value = iii
				rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
				' Once reached, this handler stays active for the rest of the procedure, so later
				' errors are skipped silently.
				On Error Resume Next
				rrcd4.Fields("DValuta").Value = 0
				rrcd4.Fields("AValuta").Value = 0
				' For IdValuta 1001 the importo columns copy the euro columns, so both pairs carry
				' the amount.
				If rrcd4.Fields("IdValuta").Value = 1001 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
				End If
				' DValuta and AValuta end as zero either way.
				rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
				rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
				rrcd4.Update()

				'SECONDA = LINEA
				rrcd4.AddNew()
				rrcd4.Fields("dataTransazione").Value = DataEmissione.Text
				rrcd4.Fields("Description").Value = Mid(Trim("" & rrcd0.Fields("descrizione").Value), 1, 60)
				rrcd4.Fields("Ref_Nr").Value = "Nota debito " & NrNota & "/" & Year(CDate(DataEmissione.Text))
				rrcd4.Fields("idContatto").Value = 0
				rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
				rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza
				If rrcd0.Fields("eurodepositi").Value > 0 Then
					If rrcd0.Fields("IdValuta").Value = 1001 Then
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
						rrcd4.Fields("europrelievi").Value = 0
					Else
						rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = 0
					End If
				ElseIf rrcd0.Fields("eurodepositi").Value < 0 Then
					If rrcd0.Fields("IdValuta").Value = 1001 Then
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
					Else
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = 0
					End If
				End If

				rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
				rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("idgruppo").Value
				' Only this second line carries the item's idprogettoadmin; the first line uses 0.
				rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
				rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
				rrcd4.Fields("DataReport").Value = DCInterim.Text
				rrcd4.Fields("idsede").Value = Id_SedeGlobale
				rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
				rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
				rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza
				rrcd4.Fields("numerotransazione").Value = iii
				rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
				On Error Resume Next

				rrcd4.Fields("DValuta").Value = 0
				rrcd4.Fields("AValuta").Value = 0
				If rrcd4.Fields("IdValuta").Value = 1001 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
				End If

				rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
				rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
				rrcd4.Update()

			End If
			' Adds a step only while the total stays below Maximum, with a 0.0001 margin for
			' rounding. Maximum 100 with 3 items gives steps of 33.33..., and the third step still
			' brings PP to about 100.
			If Passi + PP - 0.0001 < ProgressBar1.Maximum Then
				PP = Passi + PP
			End If
			ProgressBar1.Value = PP
			rrcd0.MoveNext()
		Loop
		Close_rrcd()


		' The series progressive is updated with iii as both the first and the last number.
		P_AggiornaLocoSerie(iii, iii, Id_SedeGlobale)

		sql = "select TOP 100 PERCENT"
		sql = sql & vbCrLf & "  NoteDiDebito.IDNota, "
		sql = sql & vbCrLf & "  NoteDiDebito.IDConto, "
		sql = sql & vbCrLf & "  NoteDiDebito.IDContoCp, "
		sql = sql & vbCrLf & "  NoteDiDebito.DataTransazione,"
		sql = sql & vbCrLf & "  NoteDiDebito.NumeroTransazione,"
		sql = sql & vbCrLf & "  NoteDiDebito.IDSede, "
		sql = sql & vbCrLf & "  NoteDiDebito.QuotaForfait,"
		sql = sql & vbCrLf & "  NoteDiDebito.EuroImponibile,"
		sql = sql & vbCrLf & "  NoteDiDebito.EuroDepositi,"
		sql = sql & vbCrLf & "  NoteDiDebito.Descrizione,"
		sql = sql & vbCrLf & "  NoteDiDebito.Seleziona,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdValuta, "
		sql = sql & vbCrLf & "  NoteDiDebito.DataNotaDebito,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
		sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato,notedidebito.idprogettoadmin,"
		sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber, "
		sql = sql & vbCrLf & "  conti.idprogetto "
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  conti.idprogetto =" & Id_Progetto
		sql = sql & vbCrLf & "  and "
		' The view keeps this project's lines that carry the new note number and issue date,
		' ordered by account. It is dropped and recreated each time, so the report prints only
		' this note.
		sql = sql & vbCrLf & "  (IDNota=" & NrNota & ")"
		sql = sql & vbCrLf & "  and "
		sql = sql & vbCrLf & "  DataNotaDebito = " & StringaData(CDate(DataEmissione.Text))
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  NoteDiDebito.IDConto"
		On Error Resume Next
		EseguiSqlComm("drop view NotaDebitoDef ")
		On Error Resume Next
		' Errors from the drop and the create are ignored, and RefreshLinks runs once the view
		' exists.
		EseguiSqlComm("create view [NotaDebitoDef] as (" & sql & ")")
		RefreshLinks()
		Exit Sub
		MsgBox(Err.Description)
		Resume Next

	End Sub

	Private Sub NoteDebitoProgetto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
	End Sub

	Private Sub ImponibileForfait_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImponibileForfait.Enter
		With ImponibileForfait
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub ImponibileForfait_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImponibileForfait.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(ImponibileForfait.Text) = False Then

				' The text passes through ControllaVirgola before FormatNumber gives it two
				' decimals, and an empty box becomes 0,00. Focus then goes to ImportoForfait,
				' whose Enter recomputes the amount.
				ImportoConVirgola = ImponibileForfait.Text
				ControllaVirgola(ImportoConVirgola)
				ImponibileForfait.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				ImponibileForfait.Text = "0,00"
			End If
			ImportoForfait.Focus()

		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub


	Private Sub ImportoForfait_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoForfait.Enter

		If IsNt(QuotaForfait.Text) = False Then
			' Amount = taxable × rate / 100, rounded to two decimals; for example, 1000 at a rate
			' of 15 gives 150,00. It is computed only when IsNt does not hold for the rate, and
			' the user may still overwrite it.
			ImportoForfait.Text = ((CDbl(ImponibileForfait.Text) + 0) * (CDbl(QuotaForfait.Text) + 0)) / 100
			ImportoForfait.Text = FormatNumber(Math.Round(CDbl(ImportoForfait.Text) + 0, 2), 2)
		End If

		With ImportoForfait
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub ImportoForfait_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoForfait.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(ImportoForfait.Text) = False Then

				' A typed amount overrides the computed one. Focus then moves to the description,
				' where Enter saves.
				ImportoConVirgola = ImportoForfait.Text
				ControllaVirgola(ImportoConVirgola)
				ImportoForfait.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				ImportoForfait.Text = "0,00"
			End If
			Ref_Nr.Focus()
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		On Error Resume Next

		' Enter or Tab saves, clears the description, falls back to DataFine when the period is
		' missing and reloads the grids.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Salvataggio()
			Id_Riga = 0
			Ref_Nr.Text = ""
			If IsDate(DCInterim.Text) = False Then
				If IsDate(DataFine.Text) = True Then DCInterim.Text = DataFine.Text
				DCInterim.Focus()
			End If
			Riesegui()
			On Error Resume Next
			If IsDate(DCInterim.Text) = False Then
				DCInterim.Focus()
			End If
			GoTo EventExitSub
			MsgBox(Err.Description)
			Resume Next
		End If

EventExitSub:
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub Salvataggio()
		' Inserts or updates one item from the entry fields, refreshes its group and project
		' columns, clears the edit state and reloads the grids.
		If IsNt(QuotaForfait.Text) = True Then QuotaForfait.Text = "0,00"
		If IsNt(ImponibileForfait.Text) = True Then ImponibileForfait.Text = "0,00"
		If IsNt(ImportoForfait.Text) = True Then ImportoForfait.Text = "0,00"

		' Without a description or an account nothing is saved, and no message is shown.
		If IsNt(Ref_Nr.Text) Then Exit Sub
		If IsNt(C_Conto) Then Exit Sub

		' The period date becomes DataTransazione of a new item, so it must be a valid date.
		If IsDate(DCInterim.Text) = False Then
			MsgBox(S_EnterDate)
			Exit Sub
		End If
		On Error Resume Next

		' For a new item the table is opened only to append. The defaults make it pending (IDNota
		' 0) and euro (IdValuta 1001), set the recovery counter-account and the period date, and
		' store Seleziona as -1.
		If IsNt(Id_Riga) Then
			sql = "Select * from " & "NoteDiDebito "
			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


			With rrcd0
				.AddNew()
				.Fields("idcontocp").Value = C_ContoRecupero
				.Fields("idnota").Value = 0
				.Fields("IdValuta").Value = 1001
				.Fields("dataTransazione").Value = DCInterim.Text
				.Fields("numerotransazione").Value = 0
				.Fields("idsede").Value = 0
				.Fields("quotaForfait").Value = 0
				.Fields("eurodepositi").Value = 0
				.Fields("EuroImponibile").Value = 0
				.Fields("Seleziona").Value = -1

				.Fields("IdNumeroTransazioneRegistrato").Value = 0
				.Fields("IdSedeRegistrato").Value = 0
			End With
		Else
			sql = "Select * from " & "NoteDiDebito where idautonumber = " & Id_Riga
			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		End If
		' These fields are set for both new and edited rows; an edited row keeps its date,
		' counter-account and selection.
		With rrcd0
			.Fields("idconto").Value = C_Conto
			.Fields("descrizione").Value = Ref_Nr.Text
			.Fields("quotaForfait").Value = FormatNumber(QuotaForfait.Text, 2)
			.Fields("EuroImponibile").Value = FormatNumber(ImponibileForfait.Text, 2)
			.Fields("eurodepositi").Value = FormatNumber(ImportoForfait.Text, 2)
			.Fields("idprogettoadmin").Value = C_Contatto

			.Update()
		End With

		rrcd0.Close()

		' Same group and project refresh as in MemorizzaContabilità, so the saved row gets
		' IdGruppo, IdGruppoCp, IdProgetto and IdProgettoCp at once.
		sql = "Update NoteDiDebito Set IdGruppo = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto)"
		sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
		cn.Execute(sql)

		sql = "Update NoteDiDebito Set IdGruppoCp = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp)"
		sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
		cn.Execute(sql)

		sql = "Update NoteDiDebito Set IdProgetto = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto)"
		sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
		cn.Execute(sql)

		sql = "Update NoteDiDebito Set IdProgettoCp = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp)"
		sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
		cn.Execute(sql)

		' Clears the edit state so that the next entry starts as a new item.
		Id_Riga = 0
		Ref_Nr.Text = ""
		C_Contatto = 0
		QuotaForfait.Text = "0,00"
		ImponibileForfait.Text = "0,00"
		ImportoForfait.Text = "0,00"
		DCBItem.Text = ""

		Riesegui()
		On Error Resume Next
		Exit Sub
		MsgBox(Err.Description)
		Resume Next
	End Sub

	Private Sub QuotaForfait_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaForfait.Enter
		With QuotaForfait
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub QuotaForfait_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaForfait.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(QuotaForfait.Text) = False Then
				ImportoConVirgola = QuotaForfait.Text
				ControllaVirgola(ImportoConVirgola)
				QuotaForfait.Text = FormatNumber(ImportoConVirgola, 2)

				' A rate above 100 is reset to 0,00; for example, 120 becomes 0,00 while 100 is
				' kept.
				If CDbl(QuotaForfait.Text) > 100 Then
					QuotaForfait.Text = "0,00"
				End If

			Else
				QuotaForfait.Text = "0,00"
			End If
			ImponibileForfait.Focus()
		End If


		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next

		If DataGrid1 Is Nothing Then
			Exit Sub
		End If


		' F12 resets DataGrid1 row heights to 19, as it does in DataGrid2.
		If eventArgs.KeyCode = Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		End If

	End Sub

	Private Sub TraduciFormNoteDebitoProgetto()
		' Sets captions for EN, ES, PO and FR; any other Id_LinguaClient gets the Italian ones.
		' Errors are ignored, and grid headers are translated separately at the end of
		' Ridimensiona.
		On Error Resume Next

		Select Case Id_LinguaClient
			Case "EN"
				Clabel.Text = "Rate - Forfait"

				Command8.Text = "Group Dates"

				Label1.Text = "Reporting Periods (Report Date)"

				Label10.Text = "Budget Item"

				Label2.Text = "Until date:"

				Label21.Text = "Debit notes Project"

				Label3.Text = "Date of Issue"

				Label4.Text = "Ratable Forfait"

				Label5.Text = "Amount Forfait"

				Label6.Text = "Description"

			Case "ES"

				Clabel.Text = "% - Forfait"

				Command8.Text = "Grupo Fechas"

				Label1.Text = "Períodos de Informe (fecha del informe)"

				Label10.Text = "Itens de orçamento"

				Label2.Text = "Hasta fecha:"

				Label21.Text = "Notas Débito Proyecto"

				Label3.Text = "Fecha de Emisión"

				Label4.Text = "Forfait ratable"

				Label5.Text = "Monto Forfait"

				Label6.Text = "Descripción"

			Case "PO"

				Clabel.Text = "Forfait"

				Command8.Text = "Grupo datas"

				Label1.Text = "Períodos de relatório (dados del rel.)"

				Label10.Text = "Artículos presupuestarios"

				Label2.Text = "Até à data:"

				Label21.Text = "Notas DDebito Projeto"

				Label3.Text = "Data de emissão"

				Label4.Text = "Pacote Tributável"

				Label5.Text = "Montante Package"

				Label6.Text = "Descrição"

			Case "FR"

				Clabel.Text = "Forfait"

				Command8.Text = "Groupe dates"

				Label1.Text = "Périodes de rapport (date)"

				Label10.Text = "Postes budgétaires"

				Label2.Text = "Jusqu'à la date:"

				Label21.Text = "Dette Notes Projet"

				Label3.Text = "Date de publication"

				Label4.Text = "Forfait imposable"

				Label5.Text = "Montant package"

				Label6.Text = "Description"

			Case Else

				Clabel.Text = "Quota Forfait"

				Command8.Text = "Raggruppa date"

				Label1.Text = "Periodi Rendicontazione (Data Report)"

				Label10.Text = "Budget Item"

				Label2.Text = "Sino alla data:"

				Label21.Text = "Note Debito Progetto"

				Label3.Text = "Data emissione"

				Label4.Text = "Imponibile Forfait"

				Label5.Text = "Importo Forfait"

				Label6.Text = "Descrizione"

		End Select

	End Sub

End Class
