' Lists the ledger movements of one account (partitadoppia rows with idconto = Id_conto) in
' DataGrid1, lets the user filter and tick them, and writes a new badge onto the ticked
' transactions. Load fills the combo boxes, then InizializzaTabella copies the matching rows into
' a per-machine table named TempMov plus NomePc with Sel set to 0. Ridimensiona then queries that
' copy, binds it to the grid and ends with Calcola_totali, which sums the amounts for the balance
' boxes. Filter handlers change shared values (C_Progetto, C_Valuta, Id_FiltraC, Id_FiltraA,
' Id_FiltraI, the date and search boxes) and call Ridimensiona. Row ticks go to the Sel column of
' the copy, and Command10 passes the ticked rows to Salvataggio, so InizializzaTabella must have
' run before any of these.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Friend Class Movimenti_conto_1B
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Balance fields reset and refilled on every Calcola_totali run; each Saldo is its Ricevuto
	''' value minus its Pagato value, taken from separate sum columns for euro and local currency.
	''' </summary>
	Dim Saldo_euro As Double
	Dim Ricevuto_euro As Double
	Dim Pagato_euro As Double
	''' <summary>
	''' Currency filter for the copy, the grid and the totals; Load seeds it from Id_FiltraV,
	''' DCValute sets it, and Command7 or Delete in DCValute puts it back to 0.
	''' </summary>
	Dim C_Valuta As Double

	Dim Command As SqlCommand = New SqlCommand
	Dim Command01 As SqlCommand = New SqlCommand
	Dim CommandDL As SqlCommand = New SqlCommand
	''' <summary>
	''' Grid row index and first visible row saved by the double-click and Sel-click handlers before
	''' a reload, and restored at the end of Ridimensiona so the view does not jump back to the top.
	''' </summary>
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer

	''' <summary>
	''' Holds the exact SELECT text of the last Ridimensiona query.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim Pagato_locale As Double
	Dim Ricevuto_locale As Double
	Dim Saldo_locale
	Dim i As Integer
	''' <summary>
	''' Badge to write onto ticked transactions: set from the contact committed in DataCombo9,
	''' cleared on entering that combo or by Command7; Salvataggio does nothing when it is empty or
	''' equal to P_Badge.
	''' </summary>
	Dim NewCBadge As String
	''' <summary>
	''' Project filter; Load takes it from Id_FiltraP and lets Id_Progetto override it, DataCombo1
	''' changes it, and Delete or Command7 sets it back to 0.
	''' </summary>
	Dim C_Progetto As Double
	''' <summary>
	''' Step and running position used only by Salvataggio to move ProgressBar1 across the ticked
	''' rows.
	''' </summary>
	Dim P As Double
	Dim PP As Double
	Dim sqlS As String
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		' Reassigning the badge already being listed would change nothing, so the click stops
		' here; an empty NewCBadge is stopped inside Salvataggio.
		If NewCBadge = P_Badge Then Exit Sub

		' Salvataggio writes the badge and rebuilds TempMov with every Sel back at 0 before these
		' reloads run.
		Salvataggio()
		Ridimensiona()
		' Ridimensiona also calls Calcola_totali, and the balances are refreshed here as well.
		Calcola_totali()
	End Sub

	''' <summary>
	''' Clears every filter this form owns, including the shared site filters and N_Badge, then
	''' reloads. Combo captions are refreshed through CaricaValore with the cleared ids. DataInizio
	''' is left as it is, but a start date on its own adds no date condition in the queries.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		Id_FiltraC = 0
		Id_FiltraI = 0
		Id_FiltraA = 0

		C_Valuta = 0
		C_Progetto = 0
		Text1.Text = ""
		DataFine.Text = ""

		NewCBadge = ""
		N_Badge = ""

		C_Valuta = 0
		DCValute.Text = ""
		DataCombo1.Text = CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)
		DataCombo7.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraI)
		DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraC)
		DataCombo6.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraA)
		Ridimensiona()
	End Sub

	''' <summary>
	''' SelectedValue is Nothing when no bound item is chosen, and the filter is then left as it
	''' was.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub

		C_Progetto = DataCombo1.SelectedValue
		' Writes the item's display text back so the box shows the chosen title rather than any
		' partly typed text.
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

		Ridimensiona()
	End Sub

	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		With DataCombo1
			' Selecting the whole text on entry lets typing replace the old caption at once.
			DataCombo1.Select(0, Len(DataCombo1.Text))
		End With
	End Sub

	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		' Only Enter (code 13) reloads, so typing in the box does not query the database on each
		' key.
		If Asc(e.KeyChar) = 13 Then Ridimensiona()
	End Sub

	Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		' Delete with Shift up removes the project filter and reloads.
		If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
			C_Progetto = 0
			Ridimensiona()
		End If
	End Sub

	''' <summary>
	''' Committed value filters idsedecompetenza; with On Error Resume Next a failing assignment is
	''' skipped and the reload still runs.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub

		On Error Resume Next
		Id_FiltraC = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		Ridimensiona()
	End Sub


	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
		With DataCombo3
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Unlike the project and currency boxes, every key press here reloads the grid, not only
	''' Enter.
	''' </summary>
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		Ridimensiona()
	End Sub

	Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
		' Delete with Shift up removes the idsedecompetenza filter and reloads.
		If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
			Id_FiltraC = 0
			Ridimensiona()
		End If
	End Sub

	''' <summary>
	''' SelectedValue is a contact id, since Load binds the combo with idcontatto as value. It first
	''' fetches the company name for the caption and is then replaced by that contact's Badge, so
	''' NewCBadge ends up holding a badge, not an id.
	''' </summary>
	Private Sub DataCombo9_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo9.SelectionChangeCommitted
		If DataCombo9.SelectedValue Is Nothing Then
		Else
			NewCBadge = DataCombo9.SelectedValue
			DataCombo9.Text = CaricaValore("Contatti", "Nomesocietà", "IdContatto", NewCBadge)
			NewCBadge = CaricaValore("Contatti", "Badge", "IdContatto", NewCBadge)
		End If
	End Sub

	Private Sub DataCombo9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo9.Enter
		' Entering the contact box discards any earlier choice, so Command10 only uses a contact
		' committed after the latest entry; the caption is reloaded through CaricaValore with the
		' cleared key.
		NewCBadge = ""
		DataCombo9.Text = CaricaValore("Contatti", "Nomesocietà", "IdContatto", NewCBadge)
		With DataCombo9
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		With DataInizio
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim DataOk As Boolean

		' On Enter an empty start date reloads at once. Otherwise Formatta_data rewrites Val_Data
		' in place and sets DataOk, the result goes back into the box, and focus moves to DataFine
		' only for a valid date; the reload then comes from Enter in DataFine.
		If KeyAscii = 13 Then
			If IsNt(DataInizio.Text) Then
				Ridimensiona()
			Else
				Val_Data = DataInizio.Text
				Formatta_data(Val_Data, DataOk)
				DataInizio.Text = Val_Data
				If DataOk Then DataFine.Focus()
			End If
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		Me.Close()
	End Sub

	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		' The export reads what the grid currently holds, so the active filters and hidden columns
		' carry over to the sheet.
		EsportaInExcel()
	End Sub

	Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.SelectionChangeCommitted
		' The currency list holds only currencies used on this account, as built in Load.
		If DCValute.SelectedValue Is Nothing Then Exit Sub

		C_Valuta = DCValute.SelectedValue
		DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
		Ridimensiona()
	End Sub

	Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
		With DCValute
			DCValute.Select(0, Len(DCValute.Text))
		End With
	End Sub

	Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
		If Asc(e.KeyChar) = 13 Then Ridimensiona()
	End Sub

	Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
		' Delete with Shift up removes the currency filter and reloads.
		If eventArgs.Shift = 0 And eventArgs.KeyCode = Keys.Delete Then
			C_Valuta = 0
			Ridimensiona()
		End If
	End Sub

	''' <summary>
	''' The three site filters are shared values read by InizializzaTabella, Ridimensiona and
	''' Calcola_totali, and Load does not reset them, so they are cleared here on closing. Cancel is
	''' read and written back unchanged, so this handler does not block the close.
	''' </summary>
	Private Sub Movimenti_conto_1B_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

		Id_FiltraI = 0
		Id_FiltraC = 0
		Id_FiltraA = 0

		eventArgs.Cancel = Cancel
	End Sub


	''' <summary>
	''' Copies NewCBadge into partitadoppia.badge for every TempMov row ticked with Sel = 1, one
	''' UPDATE per idtransazione, then rebuilds the copy and reloads. InizializzaTabella inserts
	''' every row with Sel 0, so all ticks are cleared afterwards; with a P_Badge filter active, the
	''' updated rows no longer match it and drop out of the list.
	''' </summary>
	Private Sub Salvataggio()
		If IsNt(NewCBadge) Then
			Exit Sub
		End If
		If P_Badge = NewCBadge Then
			Exit Sub
		End If

		Dim rs As ADODB.Recordset = New ADODB.Recordset
		' From here a failing statement jumps to L0, whose Resume Next carries on with the next
		' statement, so one failed UPDATE does not stop the loop.
		On Error GoTo L0


		With rrcd30
			sql = "select * from TempMov" & NomePc & " where sel =1"
			' rrcd30 is opened on the ticked rows of the copy with a keyset cursor and pessimistic
			' locking, and closed after the loop.
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				ProgressBar1.Visible = True
				' The cursor goes to the last row to read RecordCount and back to the first before
				' the loop. The step spreads the bar's Maximum over the rows: a Maximum of 100 and
				' 8 rows gives a step of 12.5.
				.MoveLast()
				P = ProgressBar1.Maximum / .RecordCount
				.MoveFirst()
				PP = 0
			End If
			While .EOF = False
				sql = "update partitadoppia "
				' Single quotes in the badge are doubled so the value stays one SQL string
				' literal.
				sql = sql & vbCrLf & " set badge ='" & Replace(Trim(NewCBadge), "'", "''") & "'"
				sql = sql & vbCrLf & " where  idtransazione=" & .Fields("idtransazione").Value
				EseguiSqlComm(sql)
				PP = PP + P
				' If the running total passes Maximum it wraps to 0, since the progress bar
				' rejects a Value outside its range.
				If PP > ProgressBar1.Maximum Then PP = 0
				ProgressBar1.Value = PP
				.MoveNext()
			End While
			.Close()
		End With


		ProgressBar1.Visible = False
		' The copy is rebuilt from partitadoppia so the new badges and the cleared ticks show in
		' the grid.
		Call InizializzaTabella()
		Ridimensiona()
		Exit Sub

L0:
		Resume Next

	End Sub

	Private Sub DataCombo7_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo7.SelectionChangeCommitted
		If DataCombo7.SelectedValue Is Nothing Then Exit Sub

		On Error Resume Next
		' Committed value filters P.idsede; a failing assignment is skipped and the reload still
		' runs.
		Id_FiltraI = DataCombo7.SelectedValue
		DataCombo7.Text = DataCombo7.GetItemText(DataCombo7.SelectedItem)
		Ridimensiona()
	End Sub

	Private Sub DataCombo7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo7.Enter
		DataCombo7.Refresh()
		With DataCombo7
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataCombo7_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo7.KeyPress
		' Reloads on every key, but only while IsNt(Id_FiltraI) is False.
		If IsNt(Id_FiltraI) = False Then Ridimensiona()
	End Sub

	Private Sub DataCombo7_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo7.KeyUp
		If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
			' Delete with Shift up removes the P.idsede filter and reloads.
			Id_FiltraI = 0

			Ridimensiona()
		End If
	End Sub

	Private Sub DataCombo6_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo6.SelectionChangeCommitted
		If DataCombo6.SelectedValue Is Nothing Then Exit Sub

		On Error Resume Next
		' Committed value filters idsedeamm; a failing assignment is skipped and the reload still
		' runs.
		Id_FiltraA = DataCombo6.SelectedValue
		DataCombo6.Text = DataCombo6.GetItemText(DataCombo6.SelectedItem)
		Ridimensiona()
	End Sub

	Private Sub DataCombo6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo6.Enter
		With DataCombo6
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataCombo6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo6.KeyPress
		' Every key press reloads here as well.
		Ridimensiona()
	End Sub

	Private Sub DataCombo6_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo6.KeyUp
		If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
			' Delete with Shift up removes the idsedeamm filter and reloads.
			Id_FiltraA = 0
			Ridimensiona()
		End If
	End Sub

	''' <summary>
	''' Sums deposits and withdrawals in local currency and in euro from the table named by
	''' NomeContabilità, using the grid's project, site, currency, date and search filters, and
	''' shows the two balances. It queries that table, not the grid, and takes its lower date bound
	''' from DataStartElaborazione. Its WHERE clause has no account or empty-badge condition. On
	''' Error Resume Next keeps a failed query from interrupting the reload that called it.
	''' </summary>
	Private Sub Calcola_totali()
		On Error Resume Next
		' Every figure restarts at 0, so when no row is read the balances show 0 and not the
		' previous values.
		Ricevuto_euro = 0
		Pagato_euro = 0
		Ricevuto_locale = 0
		Pagato_locale = 0
		Saldo_euro = 0
		Saldo_locale = 0

		sql = "Select sum(ImportoDepositi) as LocaleDare, "
		sql = sql & vbCrLf & " sum(ImportoPrelievi) as LocaleAvere,"
		sql = sql & vbCrLf & "  sum(EuroDepositi)  as EuroDare, "
		sql = sql & vbCrLf & "  sum(Europrelievi) as EuroAvere,"
		sql = sql & vbCrLf & "  sum(DareRendiconto)  as RDare, "
		sql = sql & vbCrLf & "  sum(AvereRendiconto) as RAvere"
		sql = sql & vbCrLf & "  from " & NomeContabilità & " P "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " ( P.datatransazione > " & DataStartElaborazione()
		sql = sql & vbCrLf & " ) "
		If IsNt(P_Badge) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " ( p.badge = '" & Replace(P_Badge, "'", "''")
			sql = sql & "' "
			sql = sql & vbCrLf & ") "
		End If

		If IsNt(C_Progetto) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idprogettorendiconto = " & C_Progetto
			sql = sql & vbCrLf & " ) "
		End If

		If IsNt(Id_FiltraC) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idsedecompetenza = " & Id_FiltraC
			sql = sql & vbCrLf & " ) "
		End If

		If IsNt(Id_FiltraA) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idsedeamm = " & Id_FiltraA
			sql = sql & vbCrLf & " ) "
		End If

		If IsNt(Id_FiltraI) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( P.idsede = " & Id_FiltraI
			sql = sql & vbCrLf & " ) "
		End If

		If IsNt(C_Valuta) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idValuta = " & C_Valuta
			sql = sql & vbCrLf & " ) "
		End If

		' Date rule shared by all four queries: with both boxes filled, an inclusive BETWEEN; with
		' only the end date, datatransazione < MinoreStringaData(end); a start date alone adds
		' nothing beyond the fixed lower bound above.
		If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( datatransazione  between"
			sql = sql & StringaData(CDate(DataInizio.Text))
			sql = sql & vbCrLf & "  and "
			sql = sql & StringaData(CDate(DataFine.Text))
			sql = sql & vbCrLf & " ) "
		Else
			If IsNt(DataFine.Text) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( datatransazione < "
				sql = sql & MinoreStringaData(CDate(DataFine.Text))
				sql = sql & ")"
			End If
		End If
		' Each listed punctuation mark becomes the % wildcard, so ABC-12/3 is searched as
		' %ABC%12%3% in description and Ref_Nr and matches any characters in those places. Because
		' the quote is also replaced, the literal stays intact. The badge test uses the raw text
		' with quotes doubled instead.
		If IsNt(Text1.Text) = False Then
			Stringa = Text1.Text
			Stringa = Replace(Stringa, ",", "%")
			Stringa = Replace(Stringa, "!", "%")
			Stringa = Replace(Stringa, "\", "%")
			Stringa = Replace(Stringa, Chr(34), "%")
			Stringa = Replace(Stringa, "£", "%")
			Stringa = Replace(Stringa, "$", "%")
			Stringa = Replace(Stringa, "&", "%")

			Stringa = Replace(Stringa, "/", "%")
			Stringa = Replace(Stringa, "(", "%")
			Stringa = Replace(Stringa, ")", "%")
			Stringa = Replace(Stringa, "=", "%")
			Stringa = Replace(Stringa, "?", "%")
			Stringa = Replace(Stringa, "^", "%")
			Stringa = Replace(Stringa, "'", "%")
			Stringa = Replace(Stringa, "*", "%")
			Stringa = Replace(Stringa, "+", "%")
			Stringa = Replace(Stringa, "[", "%")
			Stringa = Replace(Stringa, "]", "%")
			Stringa = Replace(Stringa, "#", "%")
			Stringa = Replace(Stringa, "@", "%")
			Stringa = Replace(Stringa, "§", "%")
			Stringa = Replace(Stringa, ".", "%")
			Stringa = Replace(Stringa, ",", "%")
			Stringa = Replace(Stringa, ";", "%")
			Stringa = Replace(Stringa, ":", "%")
			Stringa = Replace(Stringa, "-", "%")

			sql = sql & vbCrLf & " and (  "
			sql = sql & vbCrLf & " p.description like  '%" & Stringa & "%'"
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " p.Ref_Nr like  '%" & Stringa & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%'"
			sql = sql & vbCrLf & " ) "
		End If
		' rrcd0 is opened and closed within this call.
		rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' SUM over no rows returns NULL, so the IsDBNull checks leave those totals at 0.
		If rrcd0.EOF = False Then
			If IsDBNull(rrcd0.Fields("LocaleDare").Value) = False Then
				' FormatNumber rounds to two decimals and returns text, which is converted back
				' into the Double field.
				Ricevuto_locale = FormatNumber(rrcd0.Fields("LocaleDare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			End If

			If IsDBNull(rrcd0.Fields("LocaleAvere").Value) = False Then
				Pagato_locale = FormatNumber(rrcd0.Fields("LocaleAvere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			End If

			If IsDBNull(rrcd0.Fields("eurodare").Value) = False Then
				Ricevuto_euro = FormatNumber(rrcd0.Fields("eurodare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			End If
			If IsDBNull(rrcd0.Fields("euroavere").Value) = False Then
				Pagato_euro = FormatNumber(rrcd0.Fields("euroavere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			End If
		End If
		rrcd0.Close()
		' Example: 1500.00 received and 400.25 paid in euro give a balance of 1099.75; a negative
		' balance means more was paid than received.
		Saldo_euro = (Ricevuto_euro) - (Pagato_euro)
		Saldo_locale = (Ricevuto_locale) - (Pagato_locale)

		s_euro.Text = FormatNumber(Saldo_euro, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		s_locale.Text = FormatNumber(Saldo_locale, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
	End Sub

	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim NuovaData As String

		Dim DataOk As Boolean
		' On Enter a filled end date is normalised by Formatta_data and written back only when
		' valid; an empty or invalid one is left as typed. In every case the grid reloads, so
		' Enter here applies the whole date range.
		If KeyAscii = 13 Then
			If IsNt(DataFine.Text) Then
				On Error Resume Next
			Else
				NuovaData = DataFine.Text
				Formatta_data(NuovaData, DataOk)
				If DataOk = False Then
					On Error Resume Next
				Else
					DataFine.Text = NuovaData
					NuovaData = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
				End If
			End If
			Ridimensiona()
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

	''' <summary>
	''' Saves the scroll and row position that Ridimensiona restores, and puts the transaction id
	''' and number into the shared Stringa.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
		If IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If

		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index


		Stringa = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value & " " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
	End Sub

	''' <summary>
	''' Opens Mastri.xlsx in NomeFolderTemp through GetExcel and sets the font of every cell on the
	''' Mastri sheet. It writes the names of the visible grid columns in row 2 and the grid rows
	''' below them, then hides Excel and saves through Salva. Only visible columns are written, so
	''' the sheet follows the column layout set in Ridimensiona.
	''' </summary>
	Private Sub EsportaInExcel()
		Dim col As Integer
		Dim Riga As Integer
		Dim i As Integer
		Dim XLsheetChoose As String

		XLsheetChoose = NomeFolderTemp & "\Mastri.xlsx"
		GetExcel(XLsheetChoose)
		MyXl.Application.Visible = True

		FocusSheet("Mastri")
		MyXl.Application.Cells.Select()

		xlSheet.Range("A1").Activate()

		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With

		' The second block repeats the font setup and adds the 8-point size.
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Size = 8
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With
		If DataGrid1.Rows.Count > 0 Then DataGrid1.Rows(0).Selected = True

		Riga = 2
		' col counts only visible columns, so sheet column 1 holds the first visible grid column:
		' Sel, because IDTransazione is hidden.
		For i = 0 To DataGrid1.Columns.Count - 1
			If DataGrid1.Columns(i).Visible Then
				col = col + 1
				MyXl.Application.Cells(Riga, col).Value = DataGrid1.Columns(i).Name
			End If
		Next i

		On Error Resume Next
		C_rig = 0
		Reof = 0
		Reof = DataGrid1.Rows.Count

		' C_rig is 1-based; grid row C_rig - 1 goes to sheet row C_rig + 2, so grid row 0 lands in
		' sheet row 3, under the header in row 2.
		While C_rig <= Reof
			C_rig = C_rig + 1
			i = 0
			col = 0
			Riga = Riga + 1

			For i = 0 To DataGrid1.Columns.Count - 1
				If DataGrid1.Columns(i).Visible Then
					col = col + 1
					MyXl.Application.Cells(Riga, col).Value = DataGrid1.Rows(C_rig - 1).Cells(i).Value
				End If
			Next i
		End While
		MyXl.Application.Visible = False
		Salva()
	End Sub
	''' <summary>
	''' Saves the workbook under the form's Name through SalvaXls, then closes recordsets through
	''' Close_rrcd and restores the default cursor.
	''' </summary>
	Private Sub Salva()
		Dim nome As String

		MyXl.Application.Visible = False
		nome = Me.Name
		SalvaXls(nome)

		Close_rrcd()
		Me.Cursor = System.Windows.Forms.Cursors.Default

	End Sub

	Private Sub Movimenti_conto_1B_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		On Error Resume Next
		' Keeps the grid 15 pixels narrower and 250 pixels shorter than the form, and stretches
		' Label21 across the top edge.
		DataGrid1.Width = Me.Width - 15
		DataGrid1.Height = Me.Height - 250

		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
	End Sub

	''' <summary>
	''' Seeds the project and currency filters from shared values, with Id_Progetto taking priority
	''' over Id_FiltraP. It then fills the combos, empties this machine's TempLgg table, builds the
	''' copy and loads the grid. The filters must be set before InizializzaTabella, which copies
	''' only matching rows, and Ridimensiona comes last because it reads that copy.
	''' </summary>
	Private Sub Movimenti_conto_1B_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		C_Valuta = 0
		Id_Valuta = 0
		C_Progetto = 0
		NewCBadge = ""

		If IsNt(Id_FiltraV) = False Then C_Valuta = Id_FiltraV
		If IsNt(Id_FiltraP) = False Then C_Progetto = Id_FiltraP
		If IsNt(Id_Progetto) = False Then C_Progetto = Id_Progetto

		On Error Resume Next

		ComboLingua.Visible = False
		ComboLingua.Text = Id_LinguaClient

		On Error Resume Next

		DataCombo1.Text = CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)
		CaricaCB(DataCombo9, "SELECT  IdContatto, NomeSocietà From contatti ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

		On Error Resume Next
		' The currency list holds the currencies actually used on this account, and on the project
		' if one is set; the GROUP BY lists each currency once.
		TblInput = " SELECT  partitadoppia.IdValuta, "
		TblInput = TblInput & " valute.Descrizione"
		TblInput = TblInput & " FROM partitadoppia left JOIN"
		TblInput = TblInput & " valute ON valute.Id = partitadoppia.IdValuta"
		TblInput = TblInput & " where partitadoppia.idconto=" & Id_conto
		If IsNt(C_Progetto) = False Then
			TblInput = TblInput & " and "
			TblInput = TblInput & " idprogettorendiconto = "
			TblInput = TblInput & C_Progetto
		End If
		TblInput = TblInput & " GROUP BY partitadoppia.IdValuta, "
		TblInput = TblInput & " valute.Descrizione"
		TblInput = TblInput & " ORDER BY "
		TblInput = TblInput & " valute.Descrizione"
		CaricaCB(DCValute, TblInput, "descrizione", "idValuta")

		On Error Resume Next
		' The three site combos share one list of sites, each bound with idsede as value and città
		' as text.
		CaricaCB(DataCombo1, "SELECT id, titolobreve,idsede from progetti order by titolobreve ", "titolobreve", "id")
		CaricaCB(DataCombo3, "SELECT idsede,Città from elencosedi order by città ", "città", "idsede")
		CaricaCB(DataCombo6, "SELECT idsede,Città from elencosedi order by città ", "città", "idsede")
		CaricaCB(DataCombo7, "SELECT idsede,Città from elencosedi order by città ", "città", "idsede")

		DataCombo7.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraI)
		DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraC)
		DataCombo6.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraA)

		' Val_Data becomes the day after the end date when one is present; DateSerial carries an
		' overflowing day into the next month, so 31 January gives 1 February.
		If IsNt(DataFine.Text) = False Then Val_Data = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
		EseguiSqlComm("delete  from templgg" & NomePc)
		InizializzaTabella()

		' With a badge filter the heading shows the matching company name; otherwise it is cleared
		' only when the empty-badge box is ticked.
		If IsNt(P_Badge) = False Then
			Descrizione.Text = CaricaLikeValore("Contatti", "Nomesocietà", "Badge", P_Badge)
		ElseIf Check1.CheckState = 1 Then
			Descrizione.Text = ""
		End If
		DataCombo9.Text = ""
		Ridimensiona()

	End Sub


	''' <summary>
	''' Rebuilds TempMov plus NomePc from partitadoppia: NULL amounts are set to 0, the table is
	''' dropped and recreated, and the rows matching the current filters are copied in with Sel 0.
	''' Ridimensiona and Ctrl+Z only narrow this copy, so a filter widened later shows no rows
	''' beyond those copied here until this method runs again.
	''' </summary>
	Private Sub InizializzaTabella()
		On Error Resume Next

		' Above that id, the site returned by Sede_progetto becomes Id_FiltraC, matched against
		' idsedecompetenza, and its name is shown in DataCombo3.
		If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then


			'Comune Associato a Progetto
			C_SedeCompetenza = Sede_progetto(Id_Progetto)
			Id_FiltraC = C_SedeCompetenza
			DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraC)

		End If

		' NULL amounts are set to 0 on every row of partitadoppia itself; the amount columns of
		' the copy are NOT NULL, so copying a NULL would make the INSERT fail.
		sql = "Update PartitaDoppia set ImportoDepositi =0 Where ImportoDepositi IS NULL"
		cn.Execute(sql)

		sql = "Update PartitaDoppia set ImportoPrelievi =0 Where ImportoPrelievi IS NULL"
		cn.Execute(sql)

		sql = "Update PartitaDoppia set EuroDepositi =0 Where EuroDepositi IS NULL"
		cn.Execute(sql)

		sql = "Update PartitaDoppia set EuroPrelievi =0 Where EuroPrelievi IS NULL"
		cn.Execute(sql)

		' The Resume Next above ignores a DROP that fails because the table does not exist yet;
		' the handler switches to L0 only afterwards, so CREATE and INSERT errors appear in a
		' message box.
		sql = "Drop TABLE " & "[TempMov" & NomePc & "]"
		cn.Execute(sql)
		On Error GoTo L0
		' IDAutonumber numbers rows in insert order; Sel starts at 0, and the amounts have two
		' decimals with a default of 0.
		sql = "CREATE TABLE " & "[TempMov" & NomePc & "] ("
		sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL  IDENTITY (1, 1)"
		sql = sql & vbCrLf & ", [Sel] bit not NULL default 0"
		sql = sql & vbCrLf & ", [IdTransazione] int NULL"
		sql = sql & vbCrLf & ", [DataTransazione] smalldatetime NULL"
		sql = sql & vbCrLf & ", [NumeroTransazione] int NULL"
		sql = sql & vbCrLf & ", [Description] nvarchar (255) NULL"
		sql = sql & vbCrLf & ", [Ref_Nr] nvarchar (255) NULL"
		sql = sql & vbCrLf & ", [IdValuta] int NULL"
		sql = sql & vbCrLf & ", [ImportoDepositi] Decimal(18,2) not NULL default 0"
		sql = sql & vbCrLf & ", [ImportoPrelievi] Decimal(18,2) not NULL default 0"
		sql = sql & vbCrLf & ", [EuroDepositi] Decimal(18,2) not NULL default 0"
		sql = sql & vbCrLf & ", [EuroPrelievi] Decimal(18,2) not NULL default 0"
		sql = sql & vbCrLf & ", [IdProgettoRendiconto] int NULL"
		sql = sql & vbCrLf & ", [Spunta] bit NULL"
		sql = sql & vbCrLf & ", [IdSede] int NULL"
		sql = sql & vbCrLf & ", [IdConto] int NULL"
		sql = sql & vbCrLf & ", [IdContatto] int NULL"
		sql = sql & vbCrLf & ", [Badge] nvarchar (20) NULL"
		sql = sql & vbCrLf & ", [SezIva] int NULL"
		sql = sql & vbCrLf & ", [DataReport] smalldatetime NULL"
		sql = sql & vbCrLf & ", [IdProgetto] int NULL"
		sql = sql & vbCrLf & ", [idGruppo] int NULL"
		sql = sql & vbCrLf & ", [IdSedeCompetenza] int NULL"
		sql = sql & vbCrLf & ", [idSedeAmm] int NULL"
		sql = sql & vbCrLf & " )"
		cn.Execute(sql)


		sql = "INSERT INTO " & "TempMov" & NomePc & " ("
		sql = sql & vbCrLf & " Sel "
		sql = sql & vbCrLf & ", IDTransazione"
		sql = sql & vbCrLf & ", DataTransazione"
		sql = sql & vbCrLf & ", NumeroTransazione"
		sql = sql & vbCrLf & ", Description"
		sql = sql & vbCrLf & ", Ref_Nr"
		sql = sql & vbCrLf & ", P.IdValuta"
		sql = sql & vbCrLf & ", ImportoDepositi"
		sql = sql & vbCrLf & ", ImportoPrelievi"
		sql = sql & vbCrLf & ",  EuroDepositi"
		sql = sql & vbCrLf & ",  EuroPrelievi"
		sql = sql & vbCrLf & ", idprogettorendiconto"
		sql = sql & vbCrLf & ", Spunta"
		sql = sql & vbCrLf & ", IdSede"
		sql = sql & vbCrLf & ", IDConto"
		sql = sql & vbCrLf & ", IDContatto "
		sql = sql & vbCrLf & ", badge"
		sql = sql & vbCrLf & ", seziva"
		sql = sql & vbCrLf & ", DataReport"
		sql = sql & vbCrLf & ", IdProgetto"
		sql = sql & vbCrLf & ", idGruppo"
		sql = sql & vbCrLf & ", IdSedeCompetenza"
		sql = sql & vbCrLf & ", idSedeAmm"
		sql = sql & vbCrLf & ")"
		sql = sql & vbCrLf & " SELECT "
		sql = sql & vbCrLf & " 0"
		sql = sql & vbCrLf & ", IDTransazione"
		sql = sql & vbCrLf & ", DataTransazione"
		sql = sql & vbCrLf & ", NumeroTransazione"
		sql = sql & vbCrLf & ", P.Description"
		sql = sql & vbCrLf & ", Ref_Nr"
		sql = sql & vbCrLf & ", IdValuta"
		sql = sql & vbCrLf & ", ImportoDepositi"
		sql = sql & vbCrLf & ", ImportoPrelievi"
		sql = sql & vbCrLf & ",  EuroDepositi"
		sql = sql & vbCrLf & ",  EuroPrelievi"
		sql = sql & vbCrLf & ", idprogettorendiconto"
		sql = sql & vbCrLf & ", Spunta"
		sql = sql & vbCrLf & ", P.IdSede"
		sql = sql & vbCrLf & ", P.IDConto"
		sql = sql & vbCrLf & ", IDContatto "
		sql = sql & vbCrLf & ", badge"
		sql = sql & vbCrLf & ", seziva"
		sql = sql & vbCrLf & ", DataReport"
		sql = sql & vbCrLf & ", IdProgetto"
		sql = sql & vbCrLf & ", idGruppo"
		sql = sql & vbCrLf & ", IdSedeCompetenza"
		sql = sql & vbCrLf & ", idSedeAmm"
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & " PartitaDoppia AS P "
		sql = sql & vbCrLf & " where "
		' The copy's lower date bound is F_DataBilancio, the same one Ridimensiona and Ctrl+Z use;
		' Calcola_totali uses DataStartElaborazione instead.
		sql = sql & vbCrLf & " ( P.datatransazione > " & StringaData(F_DataBilancio())
		sql = sql & vbCrLf & " ) "
		' Badge rule: a P_Badge filter keeps only that badge; without one, a ticked Check1 keeps
		' only rows with no badge; otherwise badge is not filtered.
		If IsNt(P_Badge) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " ( p.badge = '" & Replace(P_Badge, "'", "''") & "') "
		Else
			If Check1.CheckState = 1 Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & " ( p.badge  is null) "
			End If

		End If
		If IsNt(Id_conto) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( p.idconto = " & Id_conto & " ) "
		End If

		If IsNt(C_Progetto) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idprogettorendiconto = " & C_Progetto & " ) "
		End If
		If IsNt(Id_FiltraC) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idsedecompetenza = " & Id_FiltraC & " ) "
		End If

		If IsNt(Id_FiltraA) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idsedeamm = " & Id_FiltraA & " ) "
		End If

		If IsNt(Id_FiltraI) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( P.idsede = " & Id_FiltraI & " ) "
		End If

		If IsNt(C_Valuta) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idValuta = " & C_Valuta & " ) "
		End If
		If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( datatransazione  between"
			sql = sql & StringaData(CDate(DataInizio.Text))
			sql = sql & vbCrLf & "  and "
			sql = sql & StringaData(CDate(DataFine.Text))
			sql = sql & vbCrLf & " ) "
		Else
			If IsNt(DataFine.Text) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( datatransazione < "
				sql = sql & MinoreStringaData(CDate(DataFine.Text))
				sql = sql & ")"
			End If
		End If
		If IsNt(Text1.Text) = False Then
			Stringa = Text1.Text
			Stringa = Replace(Stringa, ",", "%")
			Stringa = Replace(Stringa, "!", "%")
			Stringa = Replace(Stringa, "\", "%")
			Stringa = Replace(Stringa, Chr(34), "%")
			Stringa = Replace(Stringa, "£", "%")
			Stringa = Replace(Stringa, "$", "%")
			Stringa = Replace(Stringa, "&", "%")

			Stringa = Replace(Stringa, "/", "%")
			Stringa = Replace(Stringa, "(", "%")
			Stringa = Replace(Stringa, ")", "%")
			Stringa = Replace(Stringa, "=", "%")
			Stringa = Replace(Stringa, "?", "%")
			Stringa = Replace(Stringa, "^", "%")
			Stringa = Replace(Stringa, "'", "%")
			Stringa = Replace(Stringa, "*", "%")
			Stringa = Replace(Stringa, "+", "%")
			Stringa = Replace(Stringa, "[", "%")
			Stringa = Replace(Stringa, "]", "%")
			Stringa = Replace(Stringa, "#", "%")
			Stringa = Replace(Stringa, "@", "%")
			Stringa = Replace(Stringa, "§", "%")
			Stringa = Replace(Stringa, ".", "%")
			Stringa = Replace(Stringa, ",", "%")
			Stringa = Replace(Stringa, ";", "%")
			Stringa = Replace(Stringa, ":", "%")
			Stringa = Replace(Stringa, "-", "%")

			sql = sql & vbCrLf & " and (  "
			sql = sql & vbCrLf & " p.description like  '%" & Stringa & "%'"
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " p.Ref_Nr like  '%" & Stringa & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%'"
			sql = sql & vbCrLf & " ) "
		End If

		sql = sql & vbCrLf & "  ORDER BY P.DataTransazione, P.NumeroTransazione"

		On Error GoTo L0
		cn.Execute(sql)

		Exit Sub
L0:
		MsgBox(Err.Description)
		Resume Next
	End Sub


	''' <summary>
	''' Reloads DataGrid1 from TempMov plus NomePc, joined to currency, project and two site names,
	''' under the same filters used to fill the copy. It then lays out the columns, recomputes the
	''' totals and restores the saved row. The column layout below depends on the order of the
	''' SELECT list, so adding or moving a field shifts every index after it.
	''' </summary>
	Private Sub Ridimensiona()


		sql = "SELECT "
		sql = sql & vbCrLf & "  IDTransazione "
		sql = sql & vbCrLf & ", Sel "
		sql = sql & vbCrLf & ",  DataTransazione "
		sql = sql & vbCrLf & ",  NumeroTransazione"
		sql = sql & vbCrLf & ",  P.Description"
		sql = sql & vbCrLf & ",  Ref_Nr "
		sql = sql & vbCrLf & ",  IdValuta "
		sql = sql & vbCrLf & ",  V.Descrizione "
		sql = sql & vbCrLf & ",  ImportoDepositi "
		sql = sql & vbCrLf & ",  ImportoPrelievi"
		sql = sql & vbCrLf & ",   EuroDepositi"
		sql = sql & vbCrLf & ",   EuroPrelievi "
		sql = sql & vbCrLf & ",  idprogettorendiconto"
		sql = sql & vbCrLf & ",  Progetti.TitoloBreve as Progetto "
		sql = sql & vbCrLf & ",  (spunta) as Spunta "
		sql = sql & vbCrLf & ",  P.IdSede "
		' SA is joined on IdSedeamm and E on IdSede; both names come out as Città columns, at grid
		' indexes 16 and 17.
		sql = sql & vbCrLf & ",  SA.Città"
		sql = sql & vbCrLf & ",  E.Città"
		sql = sql & vbCrLf & ",  badge"
		sql = sql & vbCrLf & ",  seziva"
		sql = sql & vbCrLf & ",  P.IDConto"
		sql = sql & vbCrLf & ",  IDContatto "
		sql = sql & vbCrLf & "FROM "
		sql = sql & vbCrLf & "TempMov" & NomePc & " AS P "
		sql = sql & vbCrLf & "LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
		sql = sql & vbCrLf & "LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
		sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
		sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS SA ON P.IdSedeamm = SA.IdSede "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " ( P.datatransazione > " & StringaData(F_DataBilancio())
		sql = sql & vbCrLf & " ) "
		If IsNt(P_Badge) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " ( p.badge = '" & Replace(P_Badge, "'", "''") & "' ) "
		Else
			If Check1.CheckState = 1 Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & " ( p.badge  is null) "
			End If
		End If

		If IsNt(Id_conto) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( p.idconto = " & Id_conto
			sql = sql & vbCrLf & " ) "
		End If

		If IsNt(C_Progetto) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idprogettorendiconto = " & C_Progetto & " ) "
		End If
		If IsNt(Id_FiltraC) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idsedecompetenza = " & Id_FiltraC & " ) "
		End If

		If IsNt(Id_FiltraA) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idsedeamm = " & Id_FiltraA & " ) "
		End If

		If IsNt(Id_FiltraI) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( P.idsede = " & Id_FiltraI & " ) "
		End If

		If IsNt(C_Valuta) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( idValuta = " & C_Valuta & " ) "
		End If
		If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "( datatransazione  between"
			sql = sql & StringaData(CDate(DataInizio.Text))
			sql = sql & vbCrLf & "  and "
			sql = sql & StringaData(CDate(DataFine.Text))
			sql = sql & vbCrLf & " ) "
		Else
			If IsNt(DataFine.Text) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( datatransazione < "
				sql = sql & MinoreStringaData(CDate(DataFine.Text))
				sql = sql & ")"
			End If
		End If
		If IsNt(Text1.Text) = False Then
			Stringa = Text1.Text
			Stringa = Replace(Stringa, ",", "%")
			Stringa = Replace(Stringa, "!", "%")
			Stringa = Replace(Stringa, "\", "%")
			Stringa = Replace(Stringa, Chr(34), "%")
			Stringa = Replace(Stringa, "£", "%")
			Stringa = Replace(Stringa, "$", "%")
			Stringa = Replace(Stringa, "&", "%")

			Stringa = Replace(Stringa, "/", "%")
			Stringa = Replace(Stringa, "(", "%")
			Stringa = Replace(Stringa, ")", "%")
			Stringa = Replace(Stringa, "=", "%")
			Stringa = Replace(Stringa, "?", "%")
			Stringa = Replace(Stringa, "^", "%")
			Stringa = Replace(Stringa, "'", "%")
			Stringa = Replace(Stringa, "*", "%")
			Stringa = Replace(Stringa, "+", "%")
			Stringa = Replace(Stringa, "[", "%")
			Stringa = Replace(Stringa, "]", "%")
			Stringa = Replace(Stringa, "#", "%")
			Stringa = Replace(Stringa, "@", "%")
			Stringa = Replace(Stringa, "§", "%")
			Stringa = Replace(Stringa, ".", "%")
			Stringa = Replace(Stringa, ",", "%")
			Stringa = Replace(Stringa, ";", "%")
			Stringa = Replace(Stringa, ":", "%")
			Stringa = Replace(Stringa, "-", "%")

			sql = sql & vbCrLf & " and (  "
			sql = sql & vbCrLf & " p.description like  '%" & Stringa & "%'"
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " p.Ref_Nr like  '%" & Stringa & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%'"
			sql = sql & vbCrLf & " ) "
		End If
		sql = sql & vbCrLf & "  ORDER BY P.DataTransazione, P.NumeroTransazione"

		' Apri_Cs opens the connection cs used by the command, and Cs_close releases both once the
		' data are in Elenco.
		Apri_Cs()

		On Error GoTo L0

		' A new DataTable replaces Elenco on every reload.
		Elenco = New DataTable
		Command = cs.CreateCommand()
		Command.CommandText = sql


		StringaExportDataGrid1 = Command.CommandText

		Elenco.Clear()
		' Load reads the whole result into the DataTable, so the grid binds to an in-memory copy.
		Elenco.Load(Command.ExecuteReader())
		Command.Dispose()


		DataGrid1.InitializeLifetimeService()


		Dim bs As BindingSource = New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = (bs)


		If Not DataGrid1.DataSource Is Nothing Then

			For Each column As DataGridViewColumn In DataGrid1.Columns
				' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell, which adds a
				' filter drop-down to the column header; this is repeated on every reload.
				column.HeaderCell =
				  New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font =
				  New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)

		' All cells are read-only; a Sel tick is not edited in the cell but written to TempMov by
		' DataGrid1_CellMouseClick, which then reloads.
		DataGrid1.ReadOnly = True
		On Error Resume Next
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
		Next

		DataGrid1.Columns(0).ReadOnly = False

		' Indexes follow the SELECT list: 0 IDTransazione, 1 Sel, 2 date, 3 number, 4 description,
		' 5 Ref_Nr, 6 IdValuta, 7 currency name, 8 to 11 the four amounts, 12 project id, 13
		' project title, 14 Spunta, 15 IdSede, 16 and 17 the site names, 18 badge, 19 to 21
		' seziva, IDConto and IDContatto.
		DataGrid1.Columns(0).Visible = False
		DataGrid1.Columns(1).Width = 70
		DataGrid1.Columns(2).Width = 95
		DataGrid1.Columns(3).Width = 95
		DataGrid1.Columns(4).Width = 350
		DataGrid1.Columns(5).Width = 200
		DataGrid1.Columns(6).Visible = False
		DataGrid1.Columns(7).Width = 70
		DataGrid1.Columns(8).Width = 120
		DataGrid1.Columns(9).Width = 120
		DataGrid1.Columns(10).Width = 120
		DataGrid1.Columns(11).Width = 120
		DataGrid1.Columns(12).Visible = False
		DataGrid1.Columns(13).Width = 220
		DataGrid1.Columns(14).Width = 70
		DataGrid1.Columns(15).Visible = False
		DataGrid1.Columns(16).HeaderText = "Field"
		DataGrid1.Columns(16).Width = 80
		DataGrid1.Columns(17).Width = 80
		DataGrid1.Columns(18).Width = 80
		For i = 19 To 21
			DataGrid1.Columns(i).Visible = False
		Next i

		' The four amount columns get thousands grouping, two decimals and right alignment; the
		' width of 90 replaces the 120 set just above.
		For i = 8 To 11
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).Width = 90
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next

		' With no rows, only the totals are refreshed; the caption translation and the position
		' restore need rows to act on.
		If IsNt(DataGrid1.Rows.Count) Then
			Calcola_totali()
			Exit Sub
		End If

		TraduciFormDataGrid_movimenti_conto_1()
		Calcola_totali()
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		' Scrolls back to PosStart1 and selects row PosDgv1 in place of the default first-row
		' selection.
		If IsNt(PosDgv1) = False Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If

		Exit Sub
L0:

		MsgBox(Err.Description)
		Resume Next


	End Sub

	''' <summary>
	''' Empties this machine's TempLgg table, as Load does, then calls Back_Form.
	''' </summary>
	Private Sub Movimenti_conto_1B_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		On Error Resume Next

		EseguiSqlComm("delete  from TempLgg" & NomePc & " ")
		Back_Form()
	End Sub

	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		With Text1
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Enter (13) or Tab (9) runs the search.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Ridimensiona()
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' F12 resets every row height to 19 whatever modifier is held. The other shortcuts need Ctrl:
	''' Ctrl+[ shows the shortcut help, Ctrl+X clears every tick, and Ctrl+Z ticks the rows matching
	''' the current filters. The ticks live in the Sel column of TempMov, which Salvataggio reads.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub

		If eventArgs.KeyCode = Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		End If

		If IsNt(eventArgs.KeyCode) Then Exit Sub

		If eventArgs.Control = False Then
			Exit Sub
		End If
		On Error Resume Next

		If eventArgs.KeyCode = Keys.OemOpenBrackets Then
			MsgBox(S_InfoCtrlX_UnFlagAll & vbCrLf _
					 & S_InfoCtrlZ_FlagtAll & vbCrLf, MsgBoxStyle.OkOnly)
			Exit Sub
		End If

		If eventArgs.KeyCode = Keys.X Then
			If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				Exit Sub
			End If
			' Clears Sel on every row of the copy, including rows hidden by the grid's header
			' filters.
			sql = "update TempMov" & NomePc & " set Sel=0 "

			EseguiSqlComm(sql)
			C_rig = C_rig + 1
			Ridimensiona()
			Exit Sub
		End If


		If eventArgs.KeyCode = Keys.Z Then
			If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				Exit Sub
			End If

			' Ticks are first cleared everywhere, then set only on rows meeting the same badge,
			' account, project, site, currency, date and search conditions as Ridimensiona. A save
			' therefore reassigns the rows the query lists, whatever the header filters hide.
			sql = "update TempMov" & NomePc & " set Sel=0 "
			EseguiSqlComm(sql)
			sql = "update TempMov" & NomePc & " set Sel=1 "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " ( datatransazione > " & StringaData(F_DataBilancio())
			sql = sql & vbCrLf & " ) "

			If IsNt(P_Badge) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & " ( badge = '" & Replace(P_Badge, "'", "''") & "' ) "
			Else
				If Check1.CheckState = 1 Then
					sql = sql & vbCrLf & " and "
					sql = sql & vbCrLf & " ( badge  is null) "
				End If

			End If

			If IsNt(Id_conto) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idconto = " & Id_conto
				sql = sql & vbCrLf & " ) "
			End If

			If IsNt(C_Progetto) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idprogettorendiconto = " & C_Progetto & " ) "
			End If
			If IsNt(Id_FiltraC) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idsedecompetenza = " & Id_FiltraC & " ) "
			End If

			If IsNt(Id_FiltraA) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idsedeamm = " & Id_FiltraA & " ) "
			End If

			If IsNt(Id_FiltraI) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idsede = " & Id_FiltraI & " ) "
			End If

			If IsNt(C_Valuta) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idValuta = " & C_Valuta & " ) "
			End If
			If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( datatransazione  between"
				sql = sql & StringaData(CDate(DataInizio.Text))
				sql = sql & vbCrLf & "  and "
				sql = sql & StringaData(CDate(DataFine.Text))
				sql = sql & vbCrLf & " ) "
			Else
				If IsNt(DataFine.Text) = False Then
					sql = sql & vbCrLf & " and "
					sql = sql & vbCrLf & "( datatransazione < "
					sql = sql & MinoreStringaData(CDate(DataFine.Text))
					sql = sql & ")"
				End If
			End If
			If IsNt(Text1.Text) = False Then
				Stringa = Text1.Text
				Stringa = Replace(Stringa, ",", "%")
				Stringa = Replace(Stringa, "!", "%")
				Stringa = Replace(Stringa, "\", "%")
				Stringa = Replace(Stringa, Chr(34), "%")
				Stringa = Replace(Stringa, "£", "%")
				Stringa = Replace(Stringa, "$", "%")
				Stringa = Replace(Stringa, "&", "%")

				Stringa = Replace(Stringa, "/", "%")
				Stringa = Replace(Stringa, "(", "%")
				Stringa = Replace(Stringa, ")", "%")
				Stringa = Replace(Stringa, "=", "%")
				Stringa = Replace(Stringa, "?", "%")
				Stringa = Replace(Stringa, "^", "%")
				Stringa = Replace(Stringa, "'", "%")
				Stringa = Replace(Stringa, "*", "%")
				Stringa = Replace(Stringa, "+", "%")
				Stringa = Replace(Stringa, "[", "%")
				Stringa = Replace(Stringa, "]", "%")
				Stringa = Replace(Stringa, "#", "%")
				Stringa = Replace(Stringa, "@", "%")
				Stringa = Replace(Stringa, "§", "%")
				Stringa = Replace(Stringa, ".", "%")
				Stringa = Replace(Stringa, ",", "%")
				Stringa = Replace(Stringa, ";", "%")
				Stringa = Replace(Stringa, ":", "%")
				Stringa = Replace(Stringa, "-", "%")

				sql = sql & vbCrLf & " and (  "
				sql = sql & vbCrLf & " description like  '%" & Stringa & "%'"
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " Ref_Nr like  '%" & Stringa & "%' or badge like '%" & Replace(Text1.Text, "'", "''") & "%'"
				sql = sql & vbCrLf & " ) "
			End If

			On Error GoTo L0
			EseguiSqlComm(sql)
			Ridimensiona()
			Exit Sub
L0:
			MsgBox(Err.Description)
			Resume Next
		End If
	End Sub

	''' <summary>
	''' Clicks outside the Sel column are ignored. For Sel, ControllaCheckCell supplies the new
	''' value, which is stored on that transaction's TempMov row; the position is saved first so the
	''' reload returns to the same row.
	''' </summary>
	Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
		Dim sNomeColonna As String
		Dim SVal As Integer
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		sNomeColonna = DataGrid1.Columns(e.ColumnIndex).Name
		If LCase(sNomeColonna) <> "sel" Then
			Exit Sub
		End If

		SVal = ControllaCheckCell(DataGrid1, e.ColumnIndex)

		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If LCase(sNomeColonna) = "sel" Then

			sql = "update TempMov" & NomePc & " set Sel= " & SVal
			sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
			EseguiSqlComm(sql)
		End If

		On Error Resume Next
		Ridimensiona()
	End Sub

	''' <summary>
	''' Sets tab and label captions from Id_LinguaClient: EN, ES, PO and FR have their own texts,
	''' and any other code gets the default Italian captions.
	''' </summary>
	Private Sub TraduciFormMovimenti_conto_1B()
		On Error Resume Next

		Select Case Id_LinguaClient

			Case "EN"
				_SSTab1_TabPage0.Text = "Filters"
				_SSTab1_TabPage1.Text = "New Values"
				Label1.Text = "New BADGE"


				Label11.Text = "Field"
				Label12.Text = "Entering Branch"
				Label15.Text = "Project"
				Label17.Text = "Find"

				Label21.Text = "Record By BADGE"
				Label3.Text = "Branch"
				Label5.Text = "Balances"
				Label6.Text = "Period"
				Label7.Text = "Currency"
				Label8.Text = "Budget"
				Label9.Text = "Filter empty BADGE"

			Case "ES"
				_SSTab1_TabPage0.Text = "Filtros"
				_SSTab1_TabPage1.Text = "Nuevos Valores"
				Label1.Text = "Nueva BADGE"


				Label11.Text = "Rama"
				Label12.Text = "Rama Introducción"
				Label15.Text = "Proyecto"
				Label17.Text = "Encontrar"

				Label21.Text = "Registro por BADGE"
				Label3.Text = "Rama Principal"
				Label5.Text = "Saldos"
				Label6.Text = "Período"
				Label7.Text = "Moneda"
				Label8.Text = "Presupuesto"
				Label9.Text = "Filtrar BADGE vacía"

			Case "PO"
				_SSTab1_TabPage0.Text = "Filtros"
				_SSTab1_TabPage1.Text = "Novos Valores"
				Label1.Text = "Novo BADGE"

				Label11.Text = "Filial"
				Label12.Text = "Filial de Inserção"
				Label15.Text = "Projeto"
				Label17.Text = "Encontrar"

				Label21.Text = "Registo por BADGE"
				Label3.Text = "Filial Comp."
				Label5.Text = "Saldos"
				Label6.Text = "Período"
				Label7.Text = "Moeda"
				Label8.Text = "Orçamento"
				Label9.Text = "Filtrar selo BADGE"

			Case "FR"
				_SSTab1_TabPage0.Text = "Filtres"
				_SSTab1_TabPage1.Text = "Nouvelles valeurs"
				Label1.Text = "Nouveau BADGE"


				Label11.Text = "Branche"
				Label12.Text = "Branche Ins."
				Label15.Text = "Projet"
				Label17.Text = "Trouver"

				Label21.Text = "Entrez par BADGE"
				Label3.Text = "Branche Comp."
				Label5.Text = "Soldes"
				Label6.Text = "Période"
				Label7.Text = "Devise"
				Label8.Text = "Budget"
				Label9.Text = "Filtrer le BADGE"

			Case Else
				_SSTab1_TabPage0.Text = "Filtri"
				_SSTab1_TabPage1.Text = "Nuovi Valori"
				Label1.Text = "New BADGE"


				Label11.Text = "Sede Amm."
				Label12.Text = "Sede Ins."
				Label15.Text = "Progetto"
				Label17.Text = "Trova"

				Label21.Text = "Movimenti del BADGE"
				Label3.Text = "Sede Comp."
				Label5.Text = "Saldi"
				Label6.Text = "Periodo"
				Label7.Text = "Valuta"
				Label8.Text = "Budget"
				Label9.Text = "Filtra BADGE Vuoto"

		End Select

	End Sub

End Class
