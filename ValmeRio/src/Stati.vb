''' <summary>
''' Maintains the Stati table of states: Ridimensiona loads every row into DataGrid1, and a set of
''' text boxes edits a single row. Double-clicking a grid row runs Visualizza, which copies the row
''' into the boxes and sets C_Stato to its IdStato. Pressing Enter in IsoValuta runs Salvataggio,
''' which writes the boxes back through rrcd1, adds a missing area to Zonegeografiche and calls
''' AggiornaValute for currency rows. Cells can also be edited directly: CellBeginEdit keeps the old
''' value in SalvaValore, and CellEndEdit either writes the single column or restores that value.
''' PosStart1 and PosDgv1 record the scroll offset and selected row before each reload so that
''' Ridimensiona can put them back.
''' </summary>
Friend Class Stati
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Rebuilt from cs by each Ridimensiona call and disposed after the reader is loaded, so it
	''' never holds a live command between calls.
	''' </summary>
	Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand()
	''' <summary>
	''' Index of the first visible grid row, captured before a reload and given back to
	''' FirstDisplayedScrollingRowIndex by Ridimensiona.
	''' </summary>
	Private PosStart1 As Double
	''' <summary>
	''' Index of the grid row to reselect after a reload; also the row that CellEndEdit reads and
	''' restores.
	''' </summary>
	Private PosDgv1 As Double
	Private StringaExportDataGrid1 As String
	Private Stringa_query As String
	Dim sql_1 As String
	''' <summary>
	''' IdStato of the row loaded by Visualizza. Azzera and Load set it to 0, and Salvataggio and
	''' AggiornaValute branch on it.
	''' </summary>
	Dim C_Stato As Double
	''' <summary>
	''' Cell value captured in CellBeginEdit, written back by CellEndEdit whenever an edit is
	''' rejected, and cleared after every outcome.
	''' </summary>
	Dim SalvaValore As String
	Dim WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Clears the fields and C_Stato so that the next save goes through the description lookup
		' path in Salvataggio.
		Azzera()
		DescStato.Focus()
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		' Before closing, drops rows saved without a description, then sets Sepa = 1 in three
		' payment tables for rows with IdValuta 1001 whose state has Sepa = 1.
		TblInput = "delete from stati where descstato is null"
		EseguiSqlComm(TblInput)
		sql = "UPDATE  PagamentiDistintaDefinitiva SET Sepa = 1 WHERE IdValuta = 1001 and exists (SELECT SEPA From Stati Where idStato = PagamentiDistintaDefinitiva.idStato and Sepa=1)"
		cn.Execute(sql)
		sql = "UPDATE  FornitoriEmettiPagamenti SET Sepa = 1 WHERE IdValuta = 1001 and exists (SELECT SEPA From Stati Where idStato = FornitoriEmettiPagamenti.idStato and Sepa=1)"
		cn.Execute(sql)
		sql = "UPDATE  FornitoriPreparaPagamentiManServer SET Sepa = 1 WHERE IdValuta = 1001 and exists (SELECT SEPA From Stati Where idStato = FornitoriPreparaPagamentiManServer.idStato and Sepa=1)"
		cn.Execute(sql)
		' Close_rrcd runs before the form closes so that no recordset is left open.
		Close_rrcd()
		Me.Close()
	End Sub

	Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted

		' A commit with no selected value leaves the focus where it is.
		If DataCombo1.SelectedValue Is Nothing Then
			Exit Sub
		End If
		DataIstituzioneStato.Focus()
	End Sub

	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		Dim insx As Integer
		' Enter handlers select the whole text so that typing replaces it.
		insx = Len(DataCombo1.Text)
		DataCombo1.Select(0, insx)
	End Sub

	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		' In these KeyPress handlers, Enter moves the focus down the entry chain DescStato,
		' DataCombo1, DataIstituzioneStato, DataSoppressioneStato, IsoValuta.
		If Asc(e.KeyChar) = 13 Then
			DataIstituzioneStato.Focus()
		End If
	End Sub

	Private Sub DataIstituzioneStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataIstituzioneStato.Enter
		With DataIstituzioneStato
			Dim insx As Integer
			insx = Len(.Text)
			.Select(0, insx)
		End With
	End Sub

	Private Sub DataIstituzioneStato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataIstituzioneStato.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DataSoppressioneStato.Focus()
		End If
		' KeyAscii is never changed, so the character passes through as typed, and only a null
		' character is marked handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataIstituzioneStato_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataIstituzioneStato.Leave
		Dim Cancel As Boolean
		Dim Text As String
		Text = DataIstituzioneStato.Text
		' Formatta_data receives the text and Cancel. When Cancel comes back False and the text is
		' not IsNt, the text is reselected and the focus is kept in the box; when Cancel is True,
		' the text is written back.
		Formatta_data(Text, Cancel)
		If Cancel = False And IsNt(Text) = False Then
			With DataIstituzioneStato
				Dim insx As Integer
				insx = Len(.Text)
				.Select(0, insx)
			End With
			DataIstituzioneStato.Focus()
			Exit Sub
		End If
		If Cancel Then DataIstituzioneStato.Text = Text
	End Sub

	Private Sub DataSoppressioneStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSoppressioneStato.Enter
		With DataSoppressioneStato
			Dim insx As Integer
			insx = Len(.Text)
			.Select(0, insx)
		End With
	End Sub

	Private Sub DataSoppressioneStato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataSoppressioneStato.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			IsoValuta.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataSoppressioneStato_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSoppressioneStato.Leave
		Dim Cancel As Boolean
		Dim Text As String
		Text = DataSoppressioneStato.Text
		Formatta_data(Text, Cancel)
		If Cancel = False And IsNt(Text) = False Then
			With DataSoppressioneStato
				Dim insx As Integer
				insx = Len(.Text)
				.Select(0, insx)
			End With
			DataSoppressioneStato.Focus()
		ElseIf Cancel Then
			DataSoppressioneStato.Text = Text
		End If
		' Unlike the other date box, this handler always enables IsoValuta and moves the focus
		' there at the end, even after it has refocused itself.
		IsoValuta.Enabled = True
		IsoValuta.Focus()
	End Sub

	Private Sub DescStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescStato.Enter
		With DescStato
			Dim insx As Integer
			insx = Len(.Text)
			.Select(0, insx)
		End With
	End Sub

	Private Sub DescStato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescStato.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DataCombo1.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Stati_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormStati()
		' Errors from CaricaCB are skipped, so the form still opens with an empty area list. Only
		' ZoneGeografiche rows whose descrizione sorts above '0' are listed.
		On Error Resume Next
		CaricaCB(DataCombo1, "Select * from ZoneGeografiche where  descrizione >'0' order by descrizione", "Descrizione", "idautonumber")
		On Error Resume Next

		Ridimensiona()
		C_Stato = 0
	End Sub
	''' <summary>
	''' Runs the query, binds the result to DataGrid1, styles it and restores the saved scroll and
	''' selection. The column indexes used below follow the SELECT order: 0 IdStato, 1 DescStato, 2
	''' IdNazionaleStato, 3 and 4 the two dates, 5 IsoValuta, 6 Area, 7 SEPA, 8 USEIban, 9 ISOIban,
	''' 10 L_Iban.
	''' </summary>
	Private Sub Ridimensiona()
		' Any failure from here to the end, including an index on an empty grid, is skipped and
		' the method carries on.
		On Error Resume Next
		sql = "SELECT  "
		sql = sql & vbCrLf & " IdStato"
		sql = sql & vbCrLf & " , DescStato"
		sql = sql & vbCrLf & " , IdNazionaleStato"
		sql = sql & vbCrLf & " , DataIstituzioneStato"
		sql = sql & vbCrLf & " , DataSoppressioneStato"
		sql = sql & vbCrLf & " , IsoValuta"
		sql = sql & vbCrLf & " , Area "
		sql = sql & vbCrLf & " , SEPA "
		sql = sql & vbCrLf & " , USEIban "
		sql = sql & vbCrLf & " , ISOIban "
		sql = sql & vbCrLf & " , L_Iban "

		sql = sql & vbCrLf & " from "
		sql = sql & vbCrLf & " stati "
		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & " DescStato"
		Stringa_query = sql

		Apri_Cs()
		Dim rs As New DataTable

		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		rs.Clear()
		rs.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim bind_0 As New BindingSource(rs, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bind_0
		If DataGrid1.DataSource IsNot Nothing Then

			For Each column As DataGridViewColumn In DataGrid1.Columns

				' Wraps each header in an auto-filter header cell while keeping the original
				' header.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

			Next

		End If
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)
		' The grid is read-only only briefly, because FormattaDataGrid1 turns ReadOnly off again
		' and sets it per column.
		DataGrid1.ReadOnly = True
		FormattaDataGrid1()
		' Column 4 is hidden here, so the width it is given below has no visible effect.
		DataGrid1.Columns(0).Visible = False
		DataGrid1.Columns(1).Width = 300
		DataGrid1.Columns(2).Visible = False
		DataGrid1.Columns(4).Visible = False
		DataGrid1.Columns(3).Width = 70
		DataGrid1.Columns(4).Width = 70
		DataGrid1.Columns(5).Width = 70
		DataGrid1.Columns(6).Width = 150
		' Widths for SEPA, USEIban, ISOIban and L_Iban.
		For i = 7 To 10
			DataGrid1.Columns(i).Width = 65
		Next i
		DataGrid1.Columns(1).HeaderText = "Stato"
		DataGrid1.Columns(3).HeaderText = "Istituzione Stato"
		DataGrid1.Columns(4).HeaderText = "Soppressione Stato"
		DataGrid1.Columns(5).HeaderText = "ISO Valuta"
		DataGrid1.Columns(8).HeaderText = "Use IBAN"
		DataGrid1.Columns(9).HeaderText = "ISO IBAN"
		DataGrid1.Columns(10).HeaderText = "Lung. IBAN"
		DataGrid1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

		TraduciFormDataGrid_stati()
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		' Example: PosStart1 = 40 and PosDgv1 = 45 scroll row 40 to the top and select row 45;
		' indexes beyond the new row count raise errors that are skipped.
		If IsNt(PosDgv1) = False Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If

	End Sub

	''' <summary>
	''' Every column is painted LightYellow and then columns 1 to 10 are painted White, so only
	''' IdStato stays yellow, which matches it being the only read-only column.
	''' </summary>
	Private Sub FormattaDataGrid1()
		With DataGrid1
			For i = 0 To .ColumnCount - 1
				.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
			Next i

			sql = sql & vbCrLf & "0 IdStato"
			sql = sql & vbCrLf & "1 , DescStato"
			sql = sql & vbCrLf & "2 , IdNazionaleStato"
			sql = sql & vbCrLf & "3 , DataIstituzioneStato"
			sql = sql & vbCrLf & "4 , DataSoppressioneStato"
			sql = sql & vbCrLf & "5 , IsoValuta"
			sql = sql & vbCrLf & "6 , Area "
			sql = sql & vbCrLf & "7 , SEPA "
			sql = sql & vbCrLf & "8 , USEIban "
			sql = sql & vbCrLf & "9 , ISOIban "
			sql = sql & vbCrLf & "10 , L_Iban "

			'Colora la colonna in editazione

			For i = 1 To 10
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next i

		End With
		DataGrid1.ReadOnly = False
		With DataGrid1
			For i = 0 To 0
				.Columns(i).ReadOnly = True
			Next i
			For i = 1 To 10
				.Columns(i).ReadOnly = False
			Next i
		End With
	End Sub

	''' <summary>
	''' Needs a non-empty DescStato, otherwise nothing is saved. The IsNt(C_Stato) branch finds the
	''' row by description and the other branch finds it by IdStato; both then fill in the same
	''' fields.
	''' </summary>
	Private Sub Salvataggio()
		If IsNt(DescStato.Text) Or LCase(DescStato.Text) = "" Then
			Exit Sub
		Else
			If IsNt(C_Stato) = True Then
				' A matching description asks for overwrite confirmation: No closes and exits, Yes
				' edits the first match. With no match, a new row is added.
				TblInput = "select * from stati where  descstato like '" & Controlla_Likestringa(DescStato.Text) & "'"
				rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If Not rrcd1.EOF Then
					If MsgBox(S_SicSostituire, MsgBoxStyle.YesNo) = _
					 MsgBoxResult.No Then
						rrcd1.Close()
						Exit Sub
					End If
				Else
					rrcd1.AddNew()
				End If
			Else
				TblInput = "select * from stati where idstato = " & C_Stato
				rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				' Assumes that the IdStato exists. With no row, MoveFirst fails before the On
				' Error Resume Next below is in effect.
				rrcd1.MoveFirst()
			End If

			' From here, a failing field assignment or update is skipped, so a partial save raises
			' no message.
			On Error Resume Next
			With rrcd1
				.Fields("DescStato").Value = DescStato.Text
				.Fields("DataIstituzioneStato").Value = DataIstituzioneStato.Text
				.Fields("DataSoppressioneStato").Value = DataSoppressioneStato.Text
				' An empty suppression date is stored as an empty string.
				If IsNt(DataSoppressioneStato.Text) Then
					.Fields("DataSoppressioneStato").Value = ""
				End If
				.Fields("IsoValuta").Value = Trim(IsoValuta.Text)
				.Fields("Area").Value = DataCombo1.Text
			End With
			rrcd1.Update()
			' An area typed into the combo that is not yet in Zonegeografiche is added there, so
			' it appears in the list the next time the form opens.
			If DataCombo1.Text <> "" And IsNt(DataCombo1.Text) = False Then
				TblInput = "select * from Zonegeografiche where descrizione ='" & Replace(DataCombo1.Text, "'", "''") & "'"
				rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd2.EOF Then
					rrcd2.AddNew()
					rrcd2.Fields("descrizione").Value = DataCombo1.Text
					rrcd2.Update()
				End If
			End If
			On Error Resume Next
			Close_rrcd()
			' AggiornaValute runs before the grid is reloaded, using the same C_Stato and
			' IsoValuta text.
			AggiornaValute()
			Ridimensiona()
		End If
	End Sub

	''' <summary>
	''' Keeps currency tables in step with the state's IsoValuta. It does nothing when C_Stato or
	''' the text is IsNt, when the text is "euro" in any case, or when C_Stato is 1.
	''' </summary>
	Private Sub AggiornaValute()
		If IsNt(C_Stato) Then Exit Sub
		If IsNt(IsoValuta.Text) Then Exit Sub
		If LCase(IsoValuta.Text) = "euro" Then
			Exit Sub
		End If
		Dim rstemp As Object
		Dim sqlL As String
		Close_rrcd()
		If C_Stato <> 1 Then
			' This test trims first, so " Euro " passes the untrimmed check above but is stopped
			' here.
			If LCase(Trim(IsoValuta.Text)) Like "euro" = False Then
				TblInput = "select * from valute where Idsede = 1 AND descrizione ='" & Replace(Trim(IsoValuta.Text), "'", "''") & "'"
				rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd1.EOF Then
					rrcd1.AddNew()
					' New valute rows for sede 1 take the next id after F_MaxIdValuta.
					rrcd1.Fields("id").Value = F_MaxIdValuta() + 1
					rrcd1.Fields("descrizione").Value = Trim(IsoValuta.Text)
					rrcd1.Fields("idsede").Value = 1
					rrcd1.Update()
				End If
				rrcd1.Close()
			End If
			' For each sede of this state: ensure the sede-1 valute row exists, then insert or
			' overwrite its valuteloco row with the id returned by F_Valuta.
			TblInput = "Select * from elencosedi where idstato =" & C_Stato
			rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			On Error Resume Next
			While rrcd2.EOF = False
				' This lookup lowercases the text and compares with LIKE, whereas the one above
				' uses = on the trimmed text as typed.
				sql = "select * from valute where Idsede = 1 AND  descrizione like '" & Replace(LCase(Trim(IsoValuta.Text)), "'", "''") & "'"
				rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd1.EOF Then
					rrcd1.AddNew()
					rrcd1.Fields("id").Value = F_MaxIdValuta() + 1
					rrcd1.Fields("descrizione").Value = Trim(IsoValuta.Text)
					rrcd1.Fields("idsede").Value = 1
					rrcd1.Update()
				End If
				rrcd1.Close()
				TblInput = "select * from valuteloco where Idsede = " & rrcd2.Fields("idsede").Value &
					" AND descrizione ='" & Replace(Trim(IsoValuta.Text), "'", "''") & "'"
				rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd1.EOF Then
					rrcd1.AddNew()
				End If
				rrcd1.Fields("id").Value = F_Valuta(Trim(IsoValuta.Text))
				rrcd1.Fields("descrizione").Value = Trim(IsoValuta.Text)
				rrcd1.Fields("idsede").Value = rrcd2.Fields("idsede").Value
				rrcd1.Update()
				rrcd1.Close()
				rrcd2.MoveNext()
			End While
			' Removes valuteloco rows whose id no longer matches any valute id.
			sql = "delete  from valuteloco where not exists(select id from valute where valuteloco.id=valute.id)"
			EseguiSqlComm(sql)
			Close_rrcd()
		End If
	End Sub

	''' <summary>
	''' C_Stato takes column 0 (IdStato). Null dates and a null IsoValuta clear their boxes, but a
	''' null DescStato or Area leaves the previous text in place.
	''' </summary>
	Private Sub Visualizza()
		If IsNt(DataGrid1.RowCount) Then Exit Sub
		C_Stato = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DescStato").Value) = False Then
			DescStato.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DescStato").Value
		End If
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataIstituzioneStato").Value) = False Then
			DataIstituzioneStato.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataIstituzioneStato").Value
		Else
			DataIstituzioneStato.Text = ""
		End If
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataSoppressioneStato").Value) = False Then
			DataSoppressioneStato.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataSoppressioneStato").Value
		Else
			DataSoppressioneStato.Text = ""
		End If
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value) = False Then
			IsoValuta.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value
		Else
			IsoValuta.Text = ""
		End If
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Area").Value) = False Then
			DataCombo1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Area").Value
		End If
	End Sub

	Private Sub Azzera()
		' Resetting C_Stato makes the next save take the lookup-by-description path.
		C_Stato = 0
		DescStato.Text = ""
		DataCombo1.Text = ""
		On Error Resume Next
		IsoValuta.Text = ""
		DataIstituzioneStato.Text = ""
		DataSoppressioneStato.Text = ""
	End Sub

	Private Sub Stati_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub

	Private Sub IsoValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IsoValuta.Enter
		With IsoValuta
			Dim insx As Integer
			insx = Len(.Text)
			.Select(0, insx)
		End With
	End Sub

	Private Sub IsoValuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IsoValuta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter saves, reloads and, when Salvataggio left ApriDbSede.Errore False, clears the
		' fields, reloads again and returns to DescStato for the next entry.
		If KeyAscii = 13 Then
			ApriDbSede.Errore = False
			Salvataggio()
			Ridimensiona()
			If ApriDbSede.Errore = False Then
				Azzera()
				Ridimensiona()
				DescStato.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		' F12 resets the template and every existing row to the 19-pixel height that Ridimensiona
		' uses.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		End If

	End Sub
	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		' Position is captured before Visualizza so that the reload after a save can return to
		' this row.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		Visualizza()
		DescStato.Focus()
	End Sub
	Private Sub DataGrid1_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.RowHeaderMouseClick
		DataGrid1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
		DataGrid1.BeginEdit(False)
	End Sub

	''' <summary>
	''' Handles only SEPA and USEIban clicks: the value from ControllaCheckCell is written straight
	''' to Stati for the row's idStato, and the grid is reloaded.
	''' </summary>
	Private Sub DataGrid1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellClick
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		If IsDBNull(e.ColumnIndex) Or e.ColumnIndex = 0 Then
			Exit Sub
		End If
		Dim VbMsg As Integer
		Dim NomeCol As String
		NomeCol = DataGrid1.Columns(e.ColumnIndex).Name
		If LCase(NomeCol) <> "sepa" And LCase(NomeCol) <> "useiban" Then
			Exit Sub
		End If
		VbMsg = ControllaCheckCell(DataGrid1, e.ColumnIndex)
		' Example: a result of -1 is stored as 1. Zero and positive results are stored as they
		' are.
		If VbMsg < 0 Then
			VbMsg = 1
		End If
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		sql = "update Stati set " & NomeCol & " = " & VbMsg
		sql = sql & vbCrLf & " where  idStato=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idStato").Value
		cn.Execute(sql)
		Ridimensiona()
	End Sub

	Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
		Dim msg As String = e.ToString
		' Grid data errors are swallowed, so an invalid cell value raises no exception dialog.
		e.ThrowException = False

	End Sub
	''' <summary>
	''' Records the position and the cell's current value in SalvaValore for CellEndEdit. Rows
	''' without an IdStato, such as the new-row line, are skipped.
	''' </summary>
	Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value) Then Exit Sub
		Dim NomeCol As String
		NomeCol = DataGrid1.Columns(e.ColumnIndex).Name
		On Error Resume Next
		SalvaValore = DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value
		sql = sql & vbCrLf & "1 , DescStato"
		' The nested tests call BeginEdit(True) only for the editable text columns named in them;
		' any other column gets no call.
		If NomeCol = "DescStato" Then
			DataGrid1.BeginEdit(True)
		Else
			sql = sql & vbCrLf & "2 , IdNazionaleStato"
			If NomeCol = "IdNazionaleStato" Then
				DataGrid1.BeginEdit(True)
			Else
				sql = sql & vbCrLf & "3 , DataIstituzioneStato"
				If NomeCol = "DataIstituzioneStato" Then
					DataGrid1.BeginEdit(True)
				Else
					sql = sql & vbCrLf & "4 , DataSoppressioneStato"
					If NomeCol = "DataSoppressioneStato" Then
						DataGrid1.BeginEdit(True)
					Else
						sql = sql & vbCrLf & "5 , IsoValuta"
						If NomeCol = "IsoValuta" Then
							DataGrid1.BeginEdit(True)
						Else
							sql = sql & vbCrLf & "6 , Area "
							If NomeCol = "DescStato" Then
								DataGrid1.BeginEdit(True)
							Else
								sql = sql & vbCrLf & "7 , SEPA "
								If NomeCol = "Area" Then
									DataGrid1.BeginEdit(True)
								Else
									sql = sql & vbCrLf & "9 , ISOIban "
									If NomeCol = "ISOIban" Then
										DataGrid1.BeginEdit(True)
									Else
										sql = sql & vbCrLf & "10 , L_Iban "
										If NomeCol = "L_Iban" Then
											DataGrid1.BeginEdit(True)
										Else

										End If

									End If

								End If

							End If
						End If
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Validates one edited cell and writes that single column to Stati through rrcd1, then
	''' reloads. Any rejection puts back SalvaValore, and any runtime error jumps to errore.
	''' </summary>
	Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
		Dim Cancel As Boolean
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value) Then Exit Sub
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		' N_riga holds the edited IdStato, and the error path sets it back to 0.
		N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value
		Dim Colonna As String
		Dim NomeCol As String
		Dim NumCol As Integer
		NomeCol = DataGrid1.Columns(e.ColumnIndex).Name
		NumCol = e.ColumnIndex
		If IsNt(NomeCol) Then
			Exit Sub
		End If
		' Checkbox columns are written by CellClick, so here only the saved value is dropped.
		If NomeCol = "SEPA" Or NomeCol = "USEIban" Then
			SalvaValore = ""
		Else
			Colonna = ""
			' A DBNull cell becomes an empty string, which the IsNt test below then treats as a
			' rejected edit.
			If Not IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value) Then
				Colonna = DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value
			End If
			If IsDBNull(Colonna) Then
				DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
				SalvaValore = ""
				Exit Sub
			Else
				On Error GoTo errore
				Dim Val201 As Double
				' Numeric text is normalised through Double, so "022" is stored as "22".
				If IsNumeric(Colonna) Then
					Val201 = Colonna
					Colonna = Val201
				End If
				Dim rstemp As ADODB.Recordset
				' L_Iban accepts only numeric input. Anything else restores the old value and
				' reloads.
				If NomeCol = "L_Iban" Then
					If IsNumeric(Colonna) Then
						rstemp = rrcd1
						sql = "Select  " & NomeCol & " from Stati"
						sql = sql & vbCrLf & " where  IdStato=" & DataGrid1.Rows(PosDgv1).Cells("IdStato").Value
						rstemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
						rstemp.Fields(0).Value = Colonna
						rstemp.Update()
						rstemp.Close()
						SalvaValore = ""
						Colonna = 0
						Ridimensiona()
					Else
						DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
						SalvaValore = ""
						Colonna = 0
						Ridimensiona()
					End If
					Exit Sub
				End If

				If IsNt(Colonna) Then
					DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
					SalvaValore = ""
					Exit Sub
				Else
					Colonna = Trim(Colonna)
					If NomeCol = "DataIstituzioneStato" Or NomeCol = "DataSoppressioneStato" Then
						If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value) Then
							DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
							SalvaValore = ""
							Exit Sub
						End If
						' Formatta_data receives a copy in Val_Data. When Cancel is False and
						' Val_Data is not IsNt, the old value is restored; otherwise the trimmed
						' input Colonna is written.
						Val_Data = Colonna
						Formatta_data(Val_Data, Cancel)
						If Cancel = False And IsNt(Val_Data) = False Then
							DataGrid1.Rows(PosDgv1).Cells(NumCol).Value = SalvaValore
							SalvaValore = ""
							Exit Sub
						Else
							rstemp = rrcd1
							sql = "Select  " & NomeCol & " from Stati"
							sql = sql & vbCrLf & " where  IdStato=" & DataGrid1.Rows(PosDgv1).Cells("IdStato").Value
							rstemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
							rstemp.Fields(0).Value = Colonna
							rstemp.Update()
							rstemp.Close()
							rstemp = Nothing
							PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
							PosDgv1 = 0
							PosDgv1 = DataGrid1.CurrentRow.Index
							Colonna = ""
							SalvaValore = ""
							Ridimensiona()
							Exit Sub
						End If

					Else
						sql = sql & vbCrLf & "1 , DescStato"
						sql = sql & vbCrLf & "2 , IdNazionaleStato"
						sql = sql & vbCrLf & "5 , IsoValuta"
						sql = sql & vbCrLf & "6 , Area "
						sql = sql & vbCrLf & "9 , ISOIban "
						' ISOIban is limited to 2 characters and IsoValuta to 4. IsoValuta input
						' containing "eur" becomes "Euro", and other input is limited to 3
						' characters.
						If NomeCol = "ISOIban" Then
							If Len(Colonna) > 2 Then
								DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
								SalvaValore = ""
								Exit Sub
							End If
						End If
						If NomeCol = "IsoValuta" Then
							If Len(Colonna) > 4 Then
								DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
								SalvaValore = ""
								Exit Sub
							End If
							' Example: "eur" or "EURO" is saved as "Euro", "USD" is saved as
							' typed, and "USDX" is rejected.
							If LCase(Colonna) Like "*eur*" Then
								Colonna = "Euro"
							End If
							If LCase(Colonna) Like "*eur*" = False Then
								If Len(Colonna) > 3 Then
									DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
									SalvaValore = ""
									Exit Sub
								End If
							End If
						End If
						rstemp = rrcd1
						sql = "Select  " & NomeCol & " from Stati"
						sql = sql & vbCrLf & " where  IdStato=" & DataGrid1.Rows(PosDgv1).Cells("IdStato").Value
						rstemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

						rstemp.Fields(0).Value = Colonna
						rstemp.Update()
						rstemp.Close()
						rstemp = Nothing
						PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
						PosDgv1 = 0
						PosDgv1 = DataGrid1.CurrentRow.Index
						Colonna = ""
						SalvaValore = ""
						Ridimensiona()
						Exit Sub
					End If
				End If
' Reached only through On Error GoTo, because every normal path exits earlier. It shows the error
' and restores the previous cell value.
errore:
				MsgBox(Err.Description)
				Me.DataGrid1.Rows(PosDgv1).Cells(NumCol).Value = SalvaValore
				SalvaValore = ""
				N_riga = 0
			End If
		End If
	End Sub

	''' <summary>
	''' Sets the entry labels from Id_LinguaClient for EN, ES, PO and FR. Any other code falls to
	''' the Case Else texts, and On Error Resume Next skips any missing label.
	''' </summary>
	Private Sub TraduciFormStati()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Label1.Text = "Name"
				Label2.Text = "Date of fundation"
				Label21.Text = "Country"
				Label3.Text = "Deletion Date"
				Label4.Text = "Iso Curr"
				Label5.Text = "Area"
			Case "ES"
				Label1.Text = "Nombre"
				Label2.Text = "Fecha de fundación"
				Label21.Text = "Pays"
				Label3.Text = "Fecha de Eliminación"
				Label4.Text = "Iso Curr"
				Label5.Text = "Área"
			Case "PO"
				Label1.Text = "Nome"
				Label2.Text = "Constituição Data"
				Label21.Text = "Países"
				Label3.Text = "Supressão de dados"
				Label4.Text = "Iso Moeda"
				Label5.Text = "Área"
			Case "FR"
				Label1.Text = "Nom"
				Label2.Text = "Date de Constitution"
				Label21.Text = "Pays"
				Label3.Text = "Suppression de données"
				Label4.Text = "Taux Iso"
				Label5.Text = "Zone"
			Case Else
				Label1.Text = "Nome"
				Label2.Text = "Data Costituzione"
				Label21.Text = "Stati"
				Label3.Text = "Data Soppressione"
				Label4.Text = "Iso Valuta"
				Label5.Text = "Area"
		End Select
	End Sub
End Class
