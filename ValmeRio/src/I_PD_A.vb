' Drives keyboard and selection flow on a data-entry form whose combo boxes, date and amount
' fields store their chosen ids in shared form fields (PD_SedeCom, PD_SedeAmm, PD_ContoBanca,
' PD_Ccassa, PD_Val, PD_ProgR). Enter or Tab in a field moves focus to the next one only once that
' field's id is set, so entry runs date, project, site, administrative site, first account, second
' account, currency, amount, then the command button. F7, F8 and F9 on the two account combos
' reload their lists from different queries. The command click validates the shared fields in a
' fixed order, calls INC_Aggiorna_Lgg, then clears the date and amount for the next entry. Two
' grid handlers open a row's detail on double-click and reset row heights on F12.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

	
	''' <summary>
	''' A null selection exits and keeps the earlier PD_Ccassa. The text is set to the item's
	''' display text so the label matches the stored id, and a failure to move focus to the currency
	''' combo is ignored under On Error Resume Next.
	''' </summary>
	Private Sub INC_DCBItem_1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles INC_DCBItem_1.SelectionChangeCommitted
		
		If INC_DCBItem_1.SelectedValue Is Nothing Then
			Exit Sub
		End If
		PD_Ccassa = INC_DCBItem_1.SelectedValue
		INC_DCBItem_1.Text = INC_DCBItem_1.GetItemText(INC_DCBItem_1.SelectedItem)
		On Error Resume Next
		Inc_DCValuta.Focus()
	End Sub
	
	
	''' <summary>
	''' Selecting the whole text on entry lets typing replace the old value instead of appending to
	''' it.
	''' </summary>
	Private Sub INC_DCBItem_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_DCBItem_0.Enter
		With INC_DCBItem_0
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub INC_DCBItem_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_DCBItem_1.Enter
		With INC_DCBItem_1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub INC_DCBItem_0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles INC_DCBItem_0.KeyPress
		' Enter (13) or Tab (9) is swallowed so it neither beeps nor moves focus by itself; focus
		' advances only when IsNt(PD_ContoBanca) is False, so an empty account keeps the user
		' here.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_ContoBanca) = False Then
				INC_DCBItem_1.Focus()
			End If
		End If
	End Sub
	
	Private Sub INC_DCBItem_1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles INC_DCBItem_1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_Ccassa) = False Then
				Inc_DCValuta.Focus()
			End If
		End If
	End Sub
	
	Private Sub INC_DCBitem_0_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles INC_DCBItem_0.KeyUp
		
		' Under Option Strict Off, e.Shift is converted to Short, and it is 0 only when Shift is
		' up, so each branch below fires only for the unshifted key.
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.Shift
		
		' Delete clears the stored id as well as the text, so the submit check on PD_ContoBanca
		' will stop until a new account is chosen.
		If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
			PD_ContoBanca = 0
			INC_DCBItem_0.Text = ""
		End If
		' F7 loads the accounts StringaBancaLoco returns for the current PD_SedeCom; after the
		' reload, the text is rebuilt from the conti table as name plus report code, so an
		' existing choice stays visible.
		If KeyCode = System.Windows.Forms.Keys.F7 And Shift = 0 Then
			'Carica Nome
			sql = StringaBancaLoco(PD_SedeCom, 0)
			CaricaCB(INC_DCBItem_0, sql, "NomeConto", "idconto")
			On Error Resume Next
			If IsNt(PD_ContoBanca) = False Then
				INC_DCBItem_0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
			End If
		End If
		' F8 searches by the typed text: accounts with IdMastro 3 whose IdGruppi starts with C.IV.
		' and whose name, report code or both joined with a space contain the text, passed through
		' Controlla_Likestringa first. For example, typing abc gives three LIKE '%abc%' tests
		' joined by OR. This list is loaded with CaricaCB2 rather than CaricaCB.
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			'Carica Nome
			sql = "select "
			sql = sql & vbNewLine & " conti.IdConto, "
			sql = sql & vbNewLine & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
			sql = sql & vbNewLine & " from conti "
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " IdMastro = 3 and IdGruppi like 'C.IV.%' " 
			sql = sql & vbNewLine & " AND (nomeconto like '%" & Controlla_Likestringa(INC_DCBItem_0.Text) & "%' "
			sql = sql & vbNewLine & " or Contoreport like '%" & Controlla_Likestringa(INC_DCBItem_0.Text) & "%' "
			sql = sql & vbNewLine & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(INC_DCBItem_0.Text) & "%') "
			sql = sql & vbNewLine & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
			CaricaCB2(INC_DCBItem_0, sql, "nomeconto", "idconto")
			On Error Resume Next
			If IsNt(PD_ContoBanca) = False Then
				INC_DCBItem_0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
			End If
		End If
		
		' The assembled condition wraps StringaFinCashItalia in parentheses and, when F_ContoInvii
		' is set, adds that single account with OR inside them.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			'Carica Nome
			sql = "select "
			sql = sql & vbNewLine & " conti.IdConto, "
			sql = sql & vbNewLine & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
			sql = sql & vbNewLine & " from conti "
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & "( "
			sql = sql & vbNewLine & StringaFinCashItalia
			If IsNt(F_ContoInvii) = False Then
				sql = sql & " or conti.idconto = " & CStr(F_ContoInvii)
			End If
			sql = sql & ")  "
			sql = sql & vbNewLine & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
			' CaricaCB receives the query returned by StringaBancaHq(1), which takes the place of
			' the text assembled above.
			sql = StringaBancaHq(1)
			CaricaCB(INC_DCBItem_0, sql, "NomeConto", "idconto")
			On Error Resume Next
			If IsNt(PD_ContoBanca) = False Then
				INC_DCBItem_0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Mirrors the first account combo's keys for the second combo, with PD_Ccassa as the stored
	''' id.
	''' </summary>
	Private Sub INC_DCBitem_1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles INC_DCBItem_1.KeyUp
		
		
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.Shift
		
		If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
			PD_Ccassa = 0
			INC_DCBItem_1.Text = ""
		End If
		If KeyCode = System.Windows.Forms.Keys.F7 And Shift = 0 Then
			sql = StringaBancaLoco(PD_SedeCom, 0)
			CaricaCB(INC_DCBItem_1, sql, "NomeConto", "idconto")
			On Error Resume Next
			If IsNt(PD_Ccassa) = False Then
				INC_DCBItem_1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
			End If
		End If
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			'Carica Nome
			sql = "select "
			sql = sql & vbNewLine & " conti.IdConto, "
			sql = sql & vbNewLine & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
			sql = sql & vbNewLine & " from conti "
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " IdMastro = 3 and IdGruppi like 'C.IV.%' " 
			sql = sql & vbNewLine & " AND (nomeconto like '%" & Controlla_Likestringa(INC_DCBItem_1.Text) & "%' "
			sql = sql & vbNewLine & " or Contoreport like '%" & Controlla_Likestringa(INC_DCBItem_1.Text) & "%' "
			sql = sql & vbNewLine & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(INC_DCBItem_1.Text) & "%') "
			sql = sql & vbNewLine & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
			CaricaCB2(INC_DCBItem_1, sql, "nomeconto", "idconto")
			On Error Resume Next
			If IsNt(PD_Ccassa) = False Then
				INC_DCBItem_1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
			End If
		End If
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			'Carica Nome
			sql = "select "
			sql = sql & vbNewLine & " conti.IdConto, "
			sql = sql & vbNewLine & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
			sql = sql & vbNewLine & " from conti "
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & "( "
			sql = sql & vbNewLine & StringaFinCashItalia
			If IsNt(F_ContoInvii) = False Then
				sql = sql & " or conti.idconto = " & CStr(F_ContoInvii)
			End If
			sql = sql & ")  "
			sql = sql & vbNewLine & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
			sql = StringaBancaHq(1)
			CaricaCB(INC_DCBItem_1, sql, "NomeConto", "idconto")
			On Error Resume Next
			If IsNt(PD_Ccassa) = False Then
				INC_DCBItem_1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
			End If
		End If
	End Sub
	
	''' <summary>
	''' After the site is stored, an unset administrative site defaults to Id_SedeGlobale and shows
	''' its città from elencosedi. Focus skips the administrative site combo unless UsaSedeAmm() is
	''' True.
	''' </summary>
	Private Sub INC_DcSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles INC_DcSede.SelectionChangeCommitted
		
		If INC_DcSede.SelectedValue Is Nothing Then
			Exit Sub
		End If
		PD_SedeCom = INC_DcSede.SelectedValue
		INC_DcSede.Text = INC_DcSede.GetItemText(INC_DcSede.SelectedItem)
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		If UsaSedeAmm() Then
			INC_DcSedeAmm.Focus()
		Else
			INC_DCBItem_0.Focus()
		End If
		
	End Sub
	
	Private Sub INC_DcSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_DcSede.Enter
		
		
		' For a project above 10000001 the site comes from Sede_progetto and focus jumps ahead, so
		' the combo works as a pass-through. For example, PD_ProgR 10000002 takes the project's
		' site, while 10000001 leaves the site to be chosen by hand.
		If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			If UsaSedeAmm() Then
				INC_DcSedeAmm.Focus()
			Else
				INC_DCBItem_0.Focus()
			End If
		End If
		
		With INC_DcSede
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub INC_DcSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles INC_DcSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			' The administrative site's text is reloaded even when it was already set, and focus
			' moves on only once PD_SedeCom holds a value.
			If IsNt(PD_SedeCom) = False Then
				INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
				If UsaSedeAmm() Then
					INC_DcSedeAmm.Focus()
				Else
					INC_DCBItem_0.Focus()
				End If
			End If
			
		End If
	End Sub
	
	Private Sub INC_DcSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles INC_DcSedeAmm.SelectionChangeCommitted
		
		If INC_DcSedeAmm.SelectedValue Is Nothing Then
			
			Exit Sub
		End If
		PD_SedeAmm = INC_DcSedeAmm.SelectedValue
		INC_DcSedeAmm.Text = INC_DcSedeAmm.GetItemText(INC_DcSedeAmm.SelectedItem)
		' Focus moves to the first account only when the stored administrative site is set.
		If IsNt(PD_SedeAmm) = False Then
			INC_DCBItem_0.Focus()
		End If
	End Sub
	
	Private Sub INC_DcSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_DcSedeAmm.Enter
		' Without a project the user is sent back to the project control, so the administrative
		' site cannot be filled before one is chosen.
		If IsNt(PD_ProgR) Then
			INC_DcProgetto.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
			
			
		INC_DcSedeAmm.Select(0, Len(INC_DcSedeAmm.Text))
	End Sub
	
	Private Sub INC_DcSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles INC_DcSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_SedeAmm) = False Then
				INC_DCBItem_0.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Checks run in a fixed order, and the first failure focuses the control at fault and exits:
	''' date format, project, date allowed by ControllaDate, amount numeric, currency, first
	''' account, site, administrative site, amount not empty. PD_Ccassa is not among them, so the
	''' second account may be empty here.
	''' </summary>
	Private Sub INC_Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_Command1.Click
		
		
		If IsDate(INC_IdDate.Text) = False Then
			INC_IdDate.Focus()
			Exit Sub
		End If
		If IsNt(PD_ProgR) Then
			INC_DcProgetto.Focus()
			Exit Sub
		End If
		
		' The same date is passed as both start and end, checked against the project and the
		' global site.
		If ControllaDate(CDate(INC_IdDate.Text), CDate(INC_IdDate.Text), PD_ProgR, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
			INC_IdDate.Focus()
			Exit Sub
		End If
		' The site is taken from the project before the PD_SedeCom check, so projects above
		' 10000001 pass that check even if no site was picked.
		If PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
		End If
		If IsNumeric(INC_GrossBirr.Text) = False Then
			MsgBox(S_WrongData)
			INC_GrossBirr.Focus()
			Exit Sub
		End If
		If IsNt(PD_Val) Then
			MsgBox(S_WrongData)
			Inc_DCValuta.Focus()
			Exit Sub
		End If
		If IsNt(PD_ContoBanca) Then
			MsgBox(S_WrongData)
			INC_DCBItem_0.Focus()
			Exit Sub
		End If
		If IsNt(PD_SedeCom) Then
			MsgBox(S_WrongData)
			INC_DcSede.Focus()
			Exit Sub
		End If
		If IsNt(PD_SedeAmm) Then
			MsgBox(S_WrongData)
			INC_DcSedeAmm.Focus()
			Exit Sub
		End If
		If IsNt(INC_GrossBirr.Text) Then
			MsgBox(S_WrongData)
			INC_GrossBirr.Focus()
			Exit Sub
		End If
		' INC_Aggiorna_Lgg works from the shared fields validated above. LastNrPn keeps the number
		' just used for display. Only the date, amount and number fields are cleared, so account,
		' currency, sites and project carry over to the next entry.
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		Call INC_Aggiorna_Lgg
		LastNrPn.Text = INC_NrPn.Text
		INC_NrPn.Text = CStr(0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		INC_IdDate.Text = ""
		INC_GrossBirr.Text = "0,00"
		INC_NrPn.Text = ""
		ViewTabPage20()
		INC_IdDate.Focus()
		
		
	End Sub
	
	Private Sub Inc_DCValuta_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Inc_DCValuta.Enter
		
		With Inc_DCValuta
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub INC_DcValuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles Inc_DCValuta.SelectionChangeCommitted
		
		If Inc_DCValuta.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		' The currency id is stored before focus moves on, so the submit check on PD_Val passes
		' once a selection is committed.
		PD_Val = Inc_DCValuta.SelectedValue
		Inc_DCValuta.Text = Inc_DCValuta.GetItemText(Inc_DCValuta.SelectedItem)
		
		INC_GrossBirr.Focus()
		
	End Sub
	
	Private Sub INC_DcValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Inc_DCValuta.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_Val) = False Then
				INC_GrossBirr.Focus()
			End If
		End If
	End Sub
	
	Private Sub INC_GrossBirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_GrossBirr.Enter
		With INC_GrossBirr
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub INC_GrossBirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles INC_GrossBirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Y As String
		' A numeric zero, such as 0,00, compares equal to 0 through implicit conversion and keeps
		' focus here. A non-zero value goes through ControllaVirgola and is shown with two
		' decimals by FormatNumber, and only then is the command button enabled and focused.
		' Non-numeric text is selected for retyping.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(INC_GrossBirr.Text) = True Then
				If INC_GrossBirr.Text = 0 Then
					INC_GrossBirr.Focus()
				Else
					Y = INC_GrossBirr.Text
					ControllaVirgola(Y)
					INC_GrossBirr.Text = FormatNumber(Y, 2)
					INC_Command1.Enabled = True
					INC_Command1.Focus()
				End If
			Else
				With INC_GrossBirr
					.Select(0, Len(.Text))
				End With
				INC_GrossBirr.Focus()
			End If
		End If
	End Sub
	
	Private Sub INC_Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_IdDate.Enter
		' An empty date field is filled with today's date, so Enter alone accepts the current day.
		If IsNt(INC_IdDate.Text) Then INC_IdDate.Text = VB.Today
		If IsNt(INC_IdDate.Text) Then INC_IdDate.Text = VB.Today
		With INC_IdDate
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub INC_Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles INC_IdDate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' An empty date neither moves focus nor is validated.
			If IsNt(INC_IdDate.Text) Then
				Exit Sub
			End If
			Val_Data = INC_IdDate.Text
			' The outcome is read from valida and Val_Data after Formatta_data. An invalid
			' non-empty value keeps focus for retyping, and a valid one is written back in its
			' formatted form. If valida is False and Val_Data is empty, the code falls through and
			' still moves to the project.
			Formatta_data(Val_Data, valida)
			If valida = False And IsNt(Val_Data) = False Then
				With INC_IdDate
					.Select(0, Len(.Text))
				End With
				INC_IdDate.Focus()
				Exit Sub
			ElseIf valida = True Then 
				INC_IdDate.Text = Val_Data
				INC_DcProgetto.Focus()
			End If
			
			INC_DcProgetto.Focus()
		End If
	End Sub
	
	Private Sub BPDataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDataGrid1.DoubleClick
		' Errors are ignored, so if CurrentRow is Nothing the index line is skipped and the detail
		' call still runs.
		On Error Resume Next
		If IsNt(BPDataGrid1.Rows.Count) Then Exit Sub
		' The scroll position and current row index are saved in BTPosStart1 and BTPosDgv1 before
		' BPVisualizza_dettaglio runs. The detail item combo is then enabled and focused for
		' editing.
		BTPosStart1 = BPDataGrid1.FirstDisplayedScrollingRowIndex
		BTPosDgv1 = BPDataGrid1.CurrentRow.Index
		Call BPVisualizza_dettaglio
		BPDCBItem.Enabled = True
		BPDCBItem.Focus()
	End Sub
	
	Private Sub BPDataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPDataGrid1.KeyUp
		On Error Resume Next
		If BPDataGrid1 Is Nothing Then Exit Sub
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			BPDataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In BPDataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If
	End Sub
	
	''' <summary>
	''' These Enter handlers also select the whole text, so a typed value replaces the old one.
	''' </summary>
	Private Sub BPAcconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPAccontiInB.Enter
		With BPAccontiInB
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub BPAltreTrattenute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPAltreTratt.Enter
		With BPAltreTratt
			.Select(0, Len(.Text))
		End With
	End Sub
End Class
