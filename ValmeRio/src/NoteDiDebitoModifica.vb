' Lists debit notes with their project titles in a filterable grid, checks the ledger transaction
' behind a chosen note, and opens a correction form for it. The Load event, the Enter event of the
' search box, and Enter or Tab pressed in it all rebuild the grid through Ridimensiona. Each
' rebuild clears Id_Nota, N_transizione and Sede_Passaggio. A double-click reads the row's
' transaction number and branch and looks the transaction up in PartitaDoppia. ControllaDate's
' result then decides whether Command2 is enabled. Command2 loads "NoteDebitoProgettoCorreggi"
' only while both the transaction and the branch are nonzero. The scroll position saved on a
' double-click is restored on the next rebuild.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.OleDb
Imports System.Globalization
Imports System
Imports system.data
Imports System.Data.SqlClient
Friend Class NoteDiDebitoModifica
	Inherits System.Windows.Forms.Form
	Dim Stringa_sql As String
	''' <summary>
	''' Keeps the SQL text that last filled DataGrid1.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim Command As New SqlCommand
	''' <summary>
	''' PosStart1 and PosDgv1 hold the first visible row and the selected row, captured on
	''' double-click and reapplied by Ridimensiona after a reload.
	''' </summary>
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
	Dim DataDefinitiva As Date
	Dim C_Sede As Short
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Rebuilds the grid from the database. It first zeroes the selection values so Command2 cannot
	''' act on a row picked before the reload.
	''' </summary>
	Private Sub Ridimensiona()
		Id_Nota = 0
		Sede_Passaggio = 0
		N_transizione = 0
		sql = "Select "
		sql = sql & vbCrLf & "  IDNota,"
		sql = sql & vbCrLf & "  DataNotaDebito,"
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
		sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato"
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & "  NoteDiDebito "
		sql = sql & vbCrLf & "  inner join conti "
		sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
		sql = sql & vbCrLf & "  inner join progetti "
		sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
		sql = sql & vbCrLf & "  where "
		' Typed text goes through Val and invariant formatting, so "12abc" becomes "idnota =12"
		' and text with no leading digits becomes "idnota =0". An empty box lists every note with
		' a positive id instead.
		If Not IsNt(Numero_Ricerca.Text) Then
			sql = sql & vbCrLf & "  idnota =" & Val(Numero_Ricerca.Text).ToString(CultureInfo.InvariantCulture)
		Else
			sql = sql & vbCrLf & "  IDNota >0"
		End If
		' Grouping on every selected column collapses rows the joins repeat into one line per
		' note, date, project, transaction and branch.
		sql = sql & vbCrLf & "  group by "
		sql = sql & vbCrLf & "  IDNota,"
		sql = sql & vbCrLf & "  DataNotaDebito,"
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
		sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato"
		sql = sql & vbCrLf & "  order by "
		sql = sql & vbCrLf & "  IDNota,"
		sql = sql & vbCrLf & "  DataNotaDebito,"
		sql = sql & vbCrLf & "  progetti.titolobreve,"
		sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
		sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato"

		Apri_Cs()
		Elenco = New DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		Elenco.Clear()
		Elenco.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim bs As New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bs
		If Not DataGrid1.DataSource Is Nothing Then
			Dim col As DataGridViewColumn
			For Each col In DataGrid1.Columns
				' Wraps each header so the column gets an auto-filter drop-down.
				col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
				col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)
		DataGrid1.ReadOnly = True
		DataGrid1.Columns(0).HeaderText = "Nr."
		DataGrid1.Columns(1).HeaderText = "Data"
		DataGrid1.Columns(2).HeaderText = "Progetto"
		DataGrid1.Columns(0).Width = 100
		DataGrid1.Columns(1).Width = 100
		DataGrid1.Columns(2).Width = 250
		' The transaction and branch columns are hidden but stay in the grid, because the
		' double-click handler reads them by name.
		DataGrid1.Columns(3).Visible = False
		DataGrid1.Columns(4).Visible = False

		For i = 0 To 4 Step 1
			DataGrid1.Columns(i).ReadOnly = True
		Next i

		' With errors ignored, the restore steps below do nothing when the grid is empty or a
		' saved index is out of range.
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
		TraduciFormDataGrid_NoteDiDebitoModifica()
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click


		' Both values are set only by a double-click that found a matching transaction, and
		' Ridimensiona zeroes them again.
		If Not IsNt(N_transizione) And Not IsNt(Sede_Passaggio) Then
			Me.Cursor = Cursors.AppStarting
			Close_rrcd()
			' The form is hidden rather than closed, so it stays loaded behind the correction
			' form.
			TreatForms.LoadForm("NoteDebitoProgettoCorreggi", True)

			Me.Hide()
			Me.Cursor = Cursors.Default
		End If
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

		Me.Close()
	End Sub
	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
		Dim DataPassaggio As Date
		Dim DataDefinitiva As Date
		On Error Resume Next
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		' Saved so the next Ridimensiona returns to this scroll position and row.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		Me.Cursor = Cursors.AppStarting

		Id_Nota = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idnota").Value
		Nrmov.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdNumeroTransazioneRegistrato").Value
		' These are set before the date check and are cleared again when the check fails.
		N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdNumeroTransazioneRegistrato").Value
		Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeRegistrato").Value

		tblinput1 = "SELECT * FROM PartitaDoppia WHERE NumeroTransazione = "
		tblinput1 = tblinput1 & N_transizione
		tblinput1 = tblinput1 & " And idsede = "
		tblinput1 = tblinput1 & Sede_Passaggio
		' Opens the ledger rows of the chosen transaction at the chosen branch with a keyset
		' cursor and pessimistic locking.
		rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd4.EOF Then
		Else
			DataPassaggio = rrcd4.Fields("dataTransazione").Value
			DataDefinitiva = rrcd4.Fields("DataReport").Value
			Dim Varloc As Double = rrcd4.Fields("idprogettorendiconto").Value
			' Passes the transaction date, the report date, the reporting project id and the
			' branch, and uses the Boolean it returns as the verdict.
			Dim esito1 As Boolean = ControllaDate(DataPassaggio, DataDefinitiva, Varloc, Sede_Passaggio)

			' A false result blocks the correction. Command2 is disabled, and Id_Nota, Nrmov,
			' N_transizione and Sede_Passaggio are cleared.
			If Not esito1 Then
				MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
				rrcd4.Close()
				Id_Nota = 0
				N_transizione = 0
				Sede_Passaggio = 0
				Command2.Enabled = False
				Nrmov.Text = ""
				Me.Cursor = Cursors.Default
				Exit Sub
			Else
				rrcd4.Close()
				Command2.Enabled = True
				Me.Cursor = Cursors.Default
				Command2.Focus()
				Exit Sub
			End If
		End If
		' Reached only when no PartitaDoppia row matches. It shows S_WrongData but leaves Command2
		' enabled and keeps the values read from the row.
		rrcd4.Close()
		MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
		Command2.Enabled = True
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub NoteDiDebitoModifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormNoteDiDebitoModifica()
		On Error Resume Next
		' Shows 0 until a note is double-clicked.
		Nrmov.Text = 0
		On Error Resume Next
		Ridimensiona()
		Numero_Ricerca.Focus()
	End Sub

	Private Sub NoteDiDebitoModifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub

	''' <summary>
	''' Entering the search box reloads the list and disables Command2 until a row is picked again.
	''' </summary>
	Private Sub Numero_Ricerca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numero_Ricerca.Enter
		On Error Resume Next
		Ridimensiona()
		Command2.Enabled = False
		With Numero_Ricerca
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Numero_Ricerca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numero_Ricerca.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) reruns the search with the current text.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		' KeyAscii is never changed, so a key is swallowed only if its character code was already
		' 0.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		' F12 resets the template and every existing row to the 19-pixel height Ridimensiona sets.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		Else
		End If
	End Sub

	Private Sub TraduciFormNoteDiDebitoModifica()
		On Error Resume Next
		' Picks label texts by the client language code. Any code other than EN, ES, PO or FR gets
		' the Italian texts.
		Select Case Id_LinguaClient
			Case "EN"
				Label21.Text = "Edit Debit Notes"
				Label22.Text = "Note Nr."
				Label3.Text = "Record Nr. PN"
			Case "ES"
				Label21.Text = "Enmendar Notas de Débito"
				Label22.Text = "Nr. Nota"
				Label3.Text = "Nr. registro PN"
			Case "PO"
				Label21.Text = "Correção títulos da dívida"
				Label22.Text = "Nr. Nota"
				Label3.Text = "Nr. Inscrição PN"
			Case "FR"
				Label21.Text = "Correction note de la dette"
				Label22.Text = "Nr. Remarque"
				Label3.Text = "Enregistrement Nr PN"
			Case Else
				Label21.Text = "Correzione Note Di Debito"
				Label22.Text = "Nr. Nota"
				Label3.Text = "Nr registrazione PN"
		End Select
	End Sub

End Class
