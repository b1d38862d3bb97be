' Runs a Windows form that shows the rows of the per-computer work table PartitaDoppiaDiffCambi
' plus NomePc in DataGrid1, lets the user filter and tick them, and books the ticked
' exchange-difference rows. The date boxes, the site and project combos and the key handlers
' change the filter variables C_Sede, C_Progetto, C_Valuta and C_ContoF or the Seleziona flag in
' the table, then call RidimensionaDCambi. Most handlers save the grid's first visible row and
' current row in PosStart1 and PosDgv1 just before that call. DCCommand2 then walks the grid,
' books each ticked row through Aggiorna_LggDC and deletes it from the work table.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports ADODB
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Text
Imports ADOX

Imports VB = Microsoft.VisualBasic
Partial Friend Class DifferenzeCambiRegistra
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Books the ticked rows. The posting date must pass two checks first: it must compare greater
	''' than LaDataDef and must not be empty. On either failure the box is cleared and refocused and
	''' nothing is booked.
	''' </summary>
	Private Sub DCCommand2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand2.Click
		If DataTransazione.Text <= LaDataDef() Then
			DataTransazione.Text = ""
			DataTransazione.Focus()
			Exit Sub
		End If
		If IsNt(DataTransazione.Text) Then
			DataTransazione.Text = ""
			DataTransazione.Focus()
			Exit Sub
		End If
		On Error Resume Next
		iii = 0
		Inizio = 0
		Fine = 0
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		RidimensionaDCambi()
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		N_regI = 0
		C_rig = 0
		
		' The step is worked out again just below from a fixed 10000, so the bar's Maximum plays
		' no part in it. With 400 rows each row adds 25, and i reaches 10000 on the last row. If i
		' passes the bar's Maximum it drops back to 0 and the bar starts over.
		Dim Step_Renamed As Double = CDbl(ProgressBar1.Maximum) / DataGrid1.Rows.Count
		Dim i As Double = 0
		
		Step_Renamed = 10000 / DataGrid1.Rows.Count
		Dim S_Val As Integer
		' C_rig walks the grid rows by index from 0 until it equals the row count. Each row is
		' selected in the grid as it is handled.
		Do Until C_rig = DataGrid1.Rows.Count
			i = i + Step_Renamed
			
			If i > ProgressBar1.Maximum Then i = 0
			ProgressBar1.Visible = True
			ProgressBar1.Value = CInt(i)
			
			DataGrid1.Rows.Item(C_rig).Selected = True
			
			S_Val = DataGrid1.Rows.Item(C_rig).Cells("Seleziona").Value
			' Unticked rows are neither booked nor deleted, so they stay in the work table.
			If S_Val = 0 Then GoTo Avanti
			Differenza = DataGrid1.Rows.Item(C_rig).Cells("Diff1").Value
			On Error Resume Next
			Err.Clear()
			' A row whose Diff1 is empty is not booked but still reaches the delete below. Err is
			' cleared first, so the check that follows sees only a failure from the booking.
			If IsNt(Differenza) = False Then Call Aggiorna_LggDC()
			' A row whose booking failed stays in the work table for a later run.
			If Err.Number <> 0 Then MsgBox(Err.Description) : GoTo Avanti
			
			' The row is removed from the work table once booked, or when there was nothing to book.
			Sql = "Delete From PartitaDoppiaDiffCambi" & NomePc & "  "
			Sql = Sql & vbCrLf & " where idtransazione =" & DataGrid1.Rows.Item(C_rig).Cells("idtransazione").Value
			' From here a failing delete jumps to L0, which shows the message. Resume Next then
			' carries on at Avanti with the next row. That handler stays active into the next pass
			' until the On Error Resume Next inside the loop replaces it.
			On Error GoTo L0
			
			cn.Execute(Sql)
Avanti: 
			C_rig = C_rig + 1
		Loop 
		
		' N_regI and N_RegF hold the first and last registration numbers. N_regI is reset to 0
		' above, and Aggiorna_LggDC is the only call in this loop that could set either one.
		MsgBox("Numeri di registrazione da " & N_regI & " a " & N_RegF)

		ProgressBar1.Visible = False
		On Error Resume Next
		
		RidimensionaDCambi()
		
		' Once booking ends the site and project filters go back to 0, and both combos are filled
		' again from CaricaValore for id 0.
		C_Sede = 0
		C_Progetto = 0
DefaultComboBox: 
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
		
		Exit Sub
L0: 
		MsgBox(Err.Description)
		Resume Next
	End Sub


	''' <summary>
	''' Entering the booking button runs the same date checks as the click. Only when Text4 has a
	''' value does it save the grid position and reload the grid.
	''' </summary>
	Private Sub DCCommand2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand2.Enter
		
		If IsNt(DataTransazione.Text) Then
			DataTransazione.Text = ""
			DataTransazione.Focus()
			Exit Sub
		End If
		If DataTransazione.Text <= LaDataDef() Then
			DataTransazione.Text = ""
			DataTransazione.Focus()
			Exit Sub
		End If
		
		If IsNt(Text4.Text) Then Exit Sub
		On Error Resume Next
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		RidimensionaDCambi()
		
	End Sub
	
	''' <summary>
	''' Clears the account, project and currency filters and their boxes but leaves the site filter.
	''' The two exchange-risk account boxes are then reloaded as ContoReport, a space and NomeConto,
	''' looked up by the ids the two Id_conto functions return.
	''' </summary>
	Private Sub DCCommand6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand6.Click
		
		C_ContoF = 0
		C_Progetto = 0
		C_Valuta = 0
		
		DcProgettoL.Text = ""
		DataBItem.Text = ""
		DataValute.Text = ""
		
		contoFdoRischiCambioA.Text = CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_contoSpravvRischiCambioA())
		contoFdoRischiCambioP.Text = CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_contoFdoRischiCambioP())
	End Sub

	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		With DataFine
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab confirms the end date. Text that is not a date goes through FormatData by way
	''' of Valore_Data, and the result is written back. An empty box skips the reload and the focus
	''' change.
	''' </summary>
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If Not IsDate(DataFine.Text) Then
				If IsNt(DataFine.Text) = True Then GoTo L0
				Valore_Data = DataFine.Text
				FormatData(Valore_Data, Risultato_Data)
				DataFine.Text = Valore_Data
			End If
			RidimensionaDCambi()
			DataTransazione.Focus()
		End If
L0: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	''' <summary>
	''' Only a click in the Seleziona column does anything here. The value from ControllaCheckCell
	''' is written to the work table for the IdTransazione of the grid's current row, and the grid
	''' is reloaded from the table.
	''' </summary>
	Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
		
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		
		Dim MyCol As String = DataGrid1.Columns.Item(e.ColumnIndex).Name
		Select Case LCase(MyCol)
			Case "seleziona"
				
				Dim valore As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
				PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
				PosDgv1 = DataGrid1.CurrentRow.Index
Cancella:
				sql = "update PartitaDoppiaDiffCambi" & NomePc & " Set Seleziona = " & valore
				sql = sql & vbCrLf & "  where "
				sql = sql & vbCrLf & "  IdTransazione=" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdTransazione").Value
				cn.Execute(sql)
				
				On Error Resume Next
				RidimensionaDCambi()
		End Select
	End Sub


	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If
		' And binds tighter than Or, so F3 on its own shows the help text, as well as Ctrl plus
		' the open-bracket key.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
			MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())
			Exit Sub
		End If
		On Error Resume Next
		
		' Ctrl+X unticks every row in the work table, whatever the filters are.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
			On Error Resume Next
			
			sql = ""
			sql = "Update PartitaDoppiaDiffCambi" & NomePc & " Set Seleziona = 0"
			cn.Execute(sql)
			RidimensionaDCambi()
			Exit Sub
		End If
		
		
		' Ctrl+Z first unticks every row, then ticks only the rows that match the active filters.
		' With no filter set, the update has no where clause and ticks every row.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
			On Error Resume Next
			
			sql = "Update PartitaDoppiaDiffCambi" & NomePc & " Set Seleziona = 0 "
			cn.Execute(sql)
			
			sql = "Update PartitaDoppiaDiffCambi" & NomePc & " Set Seleziona = 1 "
			
			' Each filter uses the same pattern. The first condition adds where and jumps past the
			' And, and later ones add And because where is already in the text. With site 3 and
			' project 7 the text ends in where idsedecompetenza= 3 And idprogettorendiconto= 7.
			' The date range is added only when both date boxes hold a value.
			If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
				If InStr(1, sql, "where") <> 0 Then
				Else
					sql = sql & vbCrLf & " where "
					GoTo Vb
				End If
				sql = sql & vbCrLf & " And "
Vb: 
				sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " And " & StringaData(DataFine.Text)
			End If
			
			
			If IsNt(C_Sede) = False Then
				If InStr(1, sql, "where") <> 0 Then
				Else
					sql = sql & vbCrLf & " where "
					GoTo F3
				End If
				sql = sql & vbCrLf & " And "
F3: 
				sql = sql & vbCrLf & " idsedecompetenza=  " & C_Sede
			End If
			
			If IsNt(C_Progetto) = False Then
				If InStr(1, sql, "where") <> 0 Then
				Else
					sql = sql & vbCrLf & " where "
					GoTo F4
				End If
				sql = sql & vbCrLf & " And "
F4: 
				sql = sql & vbCrLf & " idprogettorendiconto=  " & C_Progetto
			End If
			
			
			If IsNt(C_Valuta) = False Then
				If InStr(1, sql, "where") <> 0 Then
				Else
					sql = sql & vbCrLf & " where "
					GoTo F5
				End If
				sql = sql & vbCrLf & " And "
F5: 
				sql = sql & vbCrLf & " idValuta=  " & C_Valuta
			End If
			
			
			If IsNt(C_ContoF) = False Then
				If InStr(1, sql, "where") <> 0 Then
				Else
					sql = sql & vbCrLf & " where "
					GoTo F6
				End If
				sql = sql & vbCrLf & " And "
F6: 
				sql = sql & vbCrLf & " idconto=  " & C_ContoF
			End If
			
			If IsNt(C_Sede) = False Then
				If InStr(1, sql, "where") <> 0 Then
				Else
					sql = sql & vbCrLf & " where "
					GoTo Fine
				End If
				sql = sql & vbCrLf & " And "
Fine: 
				sql = sql & vbCrLf & "  (idsedecompetenza=  " & C_Sede & ")"
			End If
M1:			cn.Execute(sql)
			
			RidimensionaDCambi()
			Exit Sub
		End If
		Exit Sub
		Resume Next
	End Sub


	''' <summary>
	''' A double-click fills the start date with the value of F_DataEsercizio and keeps it in
	''' C_DataEsercizio too.
	''' </summary>
	Private Sub DataInizio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataInizio.DoubleClick
		On Error Resume Next
		C_DataEsercizio = F_DataEsercizio()
		DataInizio.Text = C_DataEsercizio
	End Sub

	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		With DataInizio
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Follows the same rules as the end-date handler, but moves the focus to the end date and
	''' reloads the grid with the new range.
	''' </summary>
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If Not IsDate(DataInizio.Text) Then
				If IsNt(DataInizio.Text) = True Then GoTo L0
				Valore_Data = DataInizio.Text
				FormatData(Valore_Data, Risultato_Data)
				DataInizio.Text = Valore_Data
			End If
			
			DataFine.Focus()
			On Error Resume Next
			
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			
			RidimensionaDCambi()
		End If
L0: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

	''' <summary>
	''' Saves the chosen project id as the filter and reloads the grid. The box text is then set
	''' again from the progetti table by that id.
	''' </summary>
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
		
		C_Progetto = DcProgettoL.SelectedValue
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		If IsNt(C_Progetto) = True Then Exit Sub
		On Error Resume Next
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		RidimensionaDCambi()
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
	End Sub

	''' <summary>
	''' Lists only projects that have at least one PartitaDoppia row with IdValuta above 1001.
	''' </summary>
	Private Sub CaricaDcProgetti()
		Sql = "Select id,titolobreve from progetti PP where exists (Select idprogettorendiconto from PartitaDoppia P where P.idprogettorendiconto = PP.id And P.IdValuta > 1001) order by titolobreve"

		CaricaCB3(DcProgettoL, Sql, "titolobreve", "id")
	End Sub


	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		' An unset project filter is stored as 0 before its title is looked up.
		If IsNt(C_Progetto) = True Then C_Progetto = 0
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

		With DcProgettoL
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		If Asc(e.KeyChar) <> 13 Then Exit Sub
		e.Handled = True
		
		If IsNt(C_Progetto) = True Then Exit Sub
		On Error Resume Next
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		RidimensionaDCambi()
	End Sub
	
	''' <summary>
	''' Delete clears the project filter and reloads the grid. F8 and F9 only refill the combo list,
	''' and only when Shift is not held.
	''' </summary>
	Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
		
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
			C_Progetto = 0
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			On Error Resume Next
			
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			
			RidimensionaDCambi()
		End If
		
		' F8 searches every project whose titolobreve contains the typed text after
		' Controlla_Likestringa. A fresh query never contains where, so the jump to Fine always
		' happens.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			Sql = "Select id,titolobreve from progetti"
			
			If InStr(1, Sql, "where") <> 0 Then
			Else
				Sql = Sql & vbCrLf & " where "
				GoTo Fine
			End If
			Sql = Sql & vbCrLf & " And "
Fine: 
			
			Sql = Sql & vbCrLf & " titolobreve Like '%" & Controlla_Likestringa((DcProgettoL.Text)) & "%' "
			Sql = Sql & vbCrLf & "  order by titolobreve"
			CaricaCB3(DcProgettoL, Sql, "TitoloBreve", "id")
			On Error Resume Next
			
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			With DcProgettoL
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
		End If
		
		
		' F9 lists projects with PartitaDoppia rows above IdValuta 1001 dated within the start and
		' end dates. GROUP BY makes each project appear once however many rows it has.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			Sql = "Select id,titolobreve from progetti "
			Sql = Sql & vbCrLf & " INNER JOIN PARTITADOPPIA ON id = partitadoppia.idprogettorendiconto"
			Sql = Sql & vbCrLf & " where idValuta > 1001"
			Sql = Sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
			Sql = Sql & vbCrLf & " GROUP BY id,titolobreve "
			Sql = Sql & vbCrLf & " order by titolobreve"
			CaricaCB3(DcProgettoL, Sql, "TitoloBreve", "id")
			On Error Resume Next
			
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			With DcProgettoL
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
		End If
		
	End Sub
	
	''' <summary>
	''' An empty posting date defaults to December 31 of the year after the year of F_DataBilancio.
	''' </summary>
	Private Sub Datatransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
		If IsNt(DataTransazione.Text) = True Then DataTransazione.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
		With DataTransazione
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub

	''' <summary>
	''' Enter or Tab reformats a posting date that does not parse. The LaDataDef check runs only on
	''' text that has been reformatted here. A date that already parses is checked again when the
	''' booking button is entered or clicked.
	''' </summary>
	Private Sub Datatransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If Not IsDate(DataTransazione.Text) Then
				If IsNt(DataTransazione.Text) = True Then Exit Sub
				Valore_Data = DataTransazione.Text
				FormatData(Valore_Data, Risultato_Data)
				DataTransazione.Text = Valore_Data
				If DataTransazione.Text <= LaDataDef() Then
					DataTransazione.Text = ""
					DataTransazione.Focus()
					Exit Sub
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Saves the chosen site id as the filter, shows the city from elencosedi and reloads the grid.
	''' </summary>
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
		If DCSede.SelectedValue Is Nothing Then Exit Sub
		
		C_Sede = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		If IsNt(C_Sede) = True Then Exit Sub
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
		On Error Resume Next
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		RidimensionaDCambi()
	End Sub

	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
		With DCSede
			DCSede.SelectionStart = 0
			DCSede.SelectionLength = Len(DCSede.Text)
		End With
	End Sub

	''' <summary>
	''' Enter shows the city for the current site filter again and reloads the grid, but only when a
	''' site is set.
	''' </summary>
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		If Asc(e.KeyChar) <> 13 Then Exit Sub
		e.Handled = True
		
		If IsNt(C_Sede) = True Then Exit Sub
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
		On Error Resume Next
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		RidimensionaDCambi()
	End Sub

	''' <summary>
	''' Delete without Shift clears the site filter and reloads the grid. The text in the box is not
	''' changed.
	''' </summary>
	Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
		
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_Sede = 0
			On Error Resume Next
			
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			
			RidimensionaDCambi()
			Exit Sub
		End If
		
	End Sub

	Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
		With Descrizione
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab moves the focus to the booking button, whose Enter handler then checks the
	''' posting date and reloads the grid.
	''' </summary>
	Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			On Error Resume Next
			
			DCCommand2.Focus()
			
		End If
	End Sub

End Class
