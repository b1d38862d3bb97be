' Maintains the CondizioniPagamentoDecorrenza table, where each row holds a description, up to
' four due days and up to three excluded months. Ridimensiona reads all rows into a DataTable
' through a SqlClient command and binds them to DataGrid1. Double-clicking a row runs Visualizza,
' which copies the row into the edit boxes and keeps its key in C_Id. Enter or Tab walks the boxes
' from GiornoScadenza through the Mese fields to Descrizione, which proposes a default text when
' entered. A further Enter or Tab there runs Salvataggio, which writes through an ADODB recordset,
' clears the boxes and reloads the grid.
Imports ADODB
Imports System.ComponentModel


Friend Class CondizioniPagamentoDecorrenza
	Inherits System.Windows.Forms.Form

	'-------------------------------------------------------------------------------------------
	' Name              : CondizioniPagamentoDecorrenza.Frm
	' Create time       : 14/12/2009
	' Description       : gestione della tabella "condizioni pagamento"
	'-------------------------------------------------------------------------------------------
	Dim Command01 As New SqlClient.SqlCommand
	'
	' per esportare in excel
	Dim StringaExportDataGrid1 As String
	' mantengo il secondo campo  della mia tabella tblRecordset1
	' per individuare la riga dopo la ripulitura della griglia
	Dim C_Id As Double


	''' <summary>
	''' Indexed by month number 1–12, so a Mese box value can index it directly; slots 0 and 13 stay
	''' Nothing. Array_mese fills it at load, so it is empty until then.
	''' </summary>
	Dim ArrMese1(13) As String

	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	'****************************************************************

	Private Sub Array_mese()
		ArrMese1(1) = "Gennaio"
		ArrMese1(2) = "Febbraio"
		ArrMese1(3) = "Marzo"
		ArrMese1(4) = "Aprile"
		ArrMese1(5) = "Maggio"
		ArrMese1(6) = "Giugno"
		ArrMese1(7) = "Luglio"
		ArrMese1(8) = "Agosto"
		ArrMese1(9) = "Settembre"
		ArrMese1(10) = "Ottobre"
		ArrMese1(11) = "Novembre"
		ArrMese1(12) = "Dicembre"


	End Sub


	''' <summary>
	''' Copies the current grid row into the edit boxes, reading cells by column name. Under On
	''' Error Resume Next a failing statement, for instance when there is no current row, is skipped
	''' and that box keeps its previous text.
	''' </summary>
	Private Sub Visualizza()
		On Error Resume Next
		'siamo sulla griglia

		C_Id = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDDecorrenza").Value
		Descrizione.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Descrizione").Value

		GiornoScadenza.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza").Value
		GiornoScadenza1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza1").Value
		GiornoScadenza2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza2").Value
		GiornoScadenza3.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("GiornoScadenza3").Value
		Mese1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese1").Value

		Mese2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese2").Value
		Mese3.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese3").Value

		' Salvataggio stores an empty box as 0, so zeros are blanked again here. A zero day also
		' blanks every later day: days 10, 0, 25, 0 show as 10 followed by three empty boxes,
		' because GiornoScadenza1 being "0" clears boxes 1 to 3.
		If GiornoScadenza.Text = "0" Then
			GiornoScadenza.Text = ""
			GiornoScadenza1.Text = ""
			GiornoScadenza2.Text = ""
			GiornoScadenza3.Text = ""
		End If
		If GiornoScadenza1.Text = "0" Then
			GiornoScadenza1.Text = ""
			GiornoScadenza2.Text = ""
			GiornoScadenza3.Text = ""
		End If
		If GiornoScadenza2.Text = "0" Then
			GiornoScadenza2.Text = ""
			GiornoScadenza3.Text = ""
		End If
		If GiornoScadenza3.Text = "0" Then
			GiornoScadenza3.Text = ""
		End If

		' The months use the same cascade, so a Mese1 of "0" also hides Mese2 and Mese3.
		If Mese1.Text = "0" Then
			Mese1.Text = ""
			Mese2.Text = ""
			Mese3.Text = ""
		End If
		If Mese2.Text = "0" Then
			Mese2.Text = ""
			Mese3.Text = ""
		End If
		If Mese3.Text = "0" Then
			Mese3.Text = ""
		End If

	End Sub

	''' <summary>
	''' Reloads the whole table ordered by description and rebinds the grid. It runs at load and
	''' after each save, so the grid shows the saved row.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next


		sql = " select"
		sql = sql & vbCrLf & " IDDecorrenza,"
		sql = sql & vbCrLf & " Descrizione,"
		sql = sql & vbCrLf & " GiornoScadenza,"
		sql = sql & vbCrLf & " GiornoScadenza1,"
		sql = sql & vbCrLf & " GiornoScadenza2,"
		sql = sql & vbCrLf & " GiornoScadenza3,"
		sql = sql & vbCrLf & " Mese1,"
		sql = sql & vbCrLf & " Mese2,"
		' This column order fixes positions 0–8, which the formatting below addresses by index.
		sql = sql & vbCrLf & " Mese3 from  CondizioniPagamentoDecorrenza order by descrizione"

		Apri_Cs()

		'per prelevare i campi di riferimento "tutto " e "dare alla griglia "
		Dim myTable As New DataTable

		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		' The query text is kept in StringaExportDataGrid1 for the Excel export.
		StringaExportDataGrid1 = Command01.CommandText
		myTable.Clear()
		' DataTable.Load reads every row before the connection goes to Cs_close, so the grid is
		' bound to in-memory data.
		myTable.Load(Command01.ExecuteReader)
		Command01.Dispose()

		' 16/11/2020
		DataGrid1.InitializeLifetimeService()
		Dim bsource As BindingSource        ' 16/11/2020
		bsource = New BindingSource(myTable, Nothing)

		' The grid is writable only while its columns are generated and their header cells
		' replaced; it is made read-only again after the refresh.
		DataGrid1.ReadOnly = False

		DataGrid1.DataSource = bsource

		If DataGrid1.DataSource IsNot Nothing Then

			For Each column As DataGridViewColumn In DataGrid1.Columns

				' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell built
				' from the existing one.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
			Next
		End If
		' This is the same height that F12 restores in DataGrid1_KeyUp.
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command01)

		DataGrid1.Refresh()
		DataGrid1.ReadOnly = True

		On Error Resume Next
		' ridimensiono le colonne
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
		Next i

		' ID
		DataGrid1.Columns(0).Visible = False
		' Index 0 is IDDecorrenza (hidden), index 1 is Descrizione, 2–5 are the four due-day
		' columns and 6–8 the three excluded months, matching the select list.
		DataGrid1.Columns(1).Width = 480
		DataGrid1.Columns(1).HeaderText = "Scadenze  "

		For i = 2 To 5
			DataGrid1.Columns(i).HeaderText = "GG"
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).Width = 100
		Next i
		DataGrid1.Columns(6).HeaderText = "Escluso"
		DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(6).Width = 58
		DataGrid1.Columns(7).HeaderText = "Escluso"
		DataGrid1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(7).Width = 58
		DataGrid1.Columns(8).HeaderText = "Escluso"
		DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(8).Width = 58


		TraduciPFormsCondDG_14.TraduciFormDataGrid_CondizioniPagamentoDecorrenza()

	End Sub


	Private Sub Chiudi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Chiudi.Click

		Me.Close()

	End Sub

	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

		' Loading the row sets C_Id, so the next save updates that record instead of adding a new
		' one.
		Visualizza()
		GiornoScadenza.Focus()

	End Sub

	Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter


		' A default description is built only when the box is empty on entry, so a typed or loaded
		' one is kept. Example: days 10 and 20 with months 8 and 12 give "Sc.il 10 - 20 del mese
		' escluso Agosto  Dicembre".
		If IsNt(Descrizione.Text) = True Then

			If IsNt(GiornoScadenza.Text) = False Then
				Descrizione.Text = "Sc.il " & GiornoScadenza.Text
			End If

			If IsNt(GiornoScadenza1.Text) = False Then
				Descrizione.Text = Descrizione.Text & " - " & GiornoScadenza1.Text
			End If

			If IsNt(GiornoScadenza2.Text) = False Then
				Descrizione.Text = Descrizione.Text & " - " & GiornoScadenza2.Text
			End If

			If IsNt(GiornoScadenza3.Text) = False Then
				Descrizione.Text = Descrizione.Text & " - " & GiornoScadenza3.Text
			End If
			Descrizione.Text = Descrizione.Text & " del mese"

		If IsNt(Mese1.Text) = False Then
			' The box text is converted to an array index. Values 1–12 add a month name and 0 or
			' 13 add nothing; other text raises an error, since this handler has no error trap.
			Descrizione.Text = Descrizione.Text & " escluso " & ArrMese1(Mese1.Text)
		End If

		If IsNt(Mese2.Text) = False Then
			Descrizione.Text = Descrizione.Text & "  " & ArrMese1(Mese2.Text)
		End If

		If IsNt(Mese3.Text) = False Then
			Descrizione.Text = Descrizione.Text & "  " & ArrMese1(Mese3.Text)
		End If

		End If

		' The whole text is selected, so typing replaces the proposal.
		Descrizione.SelectionStart = 0
		Descrizione.SelectionLength = Len(Descrizione.Text)

	End Sub

	Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Enter or Tab here saves the record and sends focus back to the first due-day box for the
		' next entry; in the other boxes these keys only move focus along the chain.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Salvataggio()
			GiornoScadenza.Focus()
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	Private Sub CondizioniPagamentoDecorrenza_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Array_mese runs before Ridimensiona and before any entry into Descrizione can look up
		' month names.
		TraduciFormCondizioniPagamentoDecorrenza()
		On Error Resume Next

		Array_mese()

		Ridimensiona()

	End Sub

	Private Sub Salvataggio()

		' Nothing is saved without a description.
		If IsNt(Descrizione.Text) = True Then
			Exit Sub
		End If

		' Errors are trapped only after the empty check; from here on, any failure jumps to
		' ErrSalvataggio.
		On Error GoTo ErrSalvataggio

		' When a key came from Visualizza, the record is opened by IDDecorrenza with a pessimistic
		' lock, and a new row is added if the key no longer matches one. Otherwise the whole table
		' is opened only to append a row.
		If IsNt(C_Id) = False Then

			tblinput = " SELECT * from CondizioniPagamentoDecorrenza"
			tblinput = tblinput & " WHERE  iddecorrenza = " & C_Id

			rrcd1.Open(tblinput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

			If rrcd1.EOF = True Then
				rrcd1.AddNew()
			End If
		Else

			tblinput = " SELECT * from CondizioniPagamentoDecorrenza"

			rrcd1.Open(tblinput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
		End If

		rrcd1.Fields("Descrizione").Value = Descrizione.Text

		' An empty box is stored as 0, the value that Visualizza turns back into a blank.
		If IsNt(GiornoScadenza.Text) = False Then
			rrcd1.Fields("GiornoScadenza").Value = GiornoScadenza.Text
		Else
			rrcd1.Fields("GiornoScadenza").Value = 0
		End If
		If IsNt(GiornoScadenza1.Text) = False Then
			rrcd1.Fields("GiornoScadenza1").Value = GiornoScadenza1.Text
		Else
			rrcd1.Fields("GiornoScadenza1").Value = 0
		End If


		If IsNt(GiornoScadenza2.Text) = False Then
			rrcd1.Fields("GiornoScadenza2").Value = GiornoScadenza2.Text
		Else
			rrcd1.Fields("GiornoScadenza2").Value = 0
		End If


		If IsNt(GiornoScadenza3.Text) = False Then
			rrcd1.Fields("GiornoScadenza3").Value = GiornoScadenza3.Text
		Else
			rrcd1.Fields("GiornoScadenza3").Value = 0
		End If


		If IsNt(Mese1.Text) = False Then
			rrcd1.Fields("Mese1").Value = Mese1.Text
		Else
			rrcd1.Fields("Mese1").Value = 0
		End If


		If IsNt(Mese2.Text) = False Then
			rrcd1.Fields("Mese2").Value = Mese2.Text
		Else
			rrcd1.Fields("Mese2").Value = 0
		End If

		If IsNt(Mese3.Text) = False Then
			rrcd1.Fields("Mese3").Value = Mese3.Text
		Else
			rrcd1.Fields("Mese3").Value = 0
		End If


		' Update writes the row. The recordset is then closed, the boxes and C_Id are cleared so
		' the next entry starts as a new record, and the grid is reloaded.
		rrcd1.Update()
		Close_rrcd()

		C_Id = 0

		Azzera()

		On Error Resume Next
		' se clicco sul nulla > non da errore
		Ridimensiona()
		Exit Sub
ErrSalvataggio:
		Dim ErrSalvataggio1 As Exception = Err.GetException()
		' Any pending edit is cancelled and rrcd1 is closed so the recordset can be opened again;
		' the original exception is then rethrown to the caller.
		If rrcd1.State <> ObjectStateEnum.adStateClosed Then
			If rrcd1.EditMode <> EditModeEnum.adEditNone Then
				rrcd1.CancelUpdate()
			End If
			Close_rrcd()
		End If
		Throw ErrSalvataggio1
	End Sub

	''' <summary>
	''' This also resets C_Id, so the next save adds a new row.
	''' </summary>
	Private Sub Azzera()
		Descrizione.Text = ""
		C_Id = 0
		GiornoScadenza.Text = ""
		GiornoScadenza1.Text = ""
		GiornoScadenza2.Text = ""
		GiornoScadenza3.Text = ""
		Mese1.Text = ""
		Mese2.Text = ""
		Mese3.Text = ""

	End Sub

	Private Sub CondizioniPagamentoDecorrenza_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		Back_Form()

	End Sub

	Private Sub GiornoScadenza_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) moves focus to the next box, in the order: four due days, three
		' months, then Descrizione.
		If KeyAscii = 13 Or KeyAscii = 9 Then

			GiornoScadenza1.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub GiornoScadenza1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			GiornoScadenza2.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub GiornoScadenza2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			GiornoScadenza3.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub GiornoScadenza3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiornoScadenza3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			Mese1.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Mese1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			Mese2.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Mese2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			Mese3.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Mese3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

			Descrizione.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		'si vuole avere lostesso comportamento sul tasto rigth dx
		On Error Resume Next
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If

		' Only F12 is handled; every other key leaves the grid as it is.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		Else
			Exit Sub
		End If

	End Sub

	''' <summary>
	''' Sets the label texts from Id_LinguaClient: EN, ES, PO and FR each get their own texts, and
	''' any other code gets Italian.
	''' </summary>
	Private Sub TraduciFormCondizioniPagamentoDecorrenza()
		On Error Resume Next


		Dim lingua As String = Id_LinguaClient

		Select Case lingua

			Case "EN"

				DescrizioneEtichetta.Text = "Description"

				Etichetta4.Text = "Exp. Date:"
				Label1.Text = "Months excluded"
				Label21.Text = "Occurrences Payment Terms"

			Case "ES"
				DescrizioneEtichetta.Text = "Descripción"

				Etichetta4.Text = "Fecha caducidad:"
				Label1.Text = "Meses excluidos"
				Label21.Text = "Citas Condiciones de pago"

			Case "PO"
				DescrizioneEtichetta.Text = "Descrição"

				Etichetta4.Text = "Dia Prazo:"
				Label1.Text = "Meses excluídos"
				Label21.Text = "Ocorrências condições de pagamento"

			Case "FR"
				DescrizioneEtichetta.Text = "Description"

				Etichetta4.Text = "Jour Date limite:"
				Label1.Text = "Mois exclus"
				Label21.Text = "Occurrences conditions de paiement"

			Case Else

				DescrizioneEtichetta.Text = "Descrizione"

				Etichetta4.Text = "Giorno Scadenza:"
				Label1.Text = "Mesi esclusi"
				Label21.Text = "Decorrenze Condizioni di pagamento"

		End Select

	End Sub
End Class
