' Handles keys, focus and selection for the payment part of an invoice import form: payment
' condition (DataPagamto), contact type (DataTipoAnagr), payment date (DataPag), account (DCBItem)
' and contact (DcConto). Enter or Tab moves focus along two chains. One runs DataPag, DCBItem,
' then DcConto when the account needs a contact, then Command8. The other runs DataPagamto,
' DataTipoAnagr, then Command9. The handlers share the ids C_Pagamento, C_contoPag, C_ContattoPag
' and C_Tipo_Contatto, so a choice in one box changes what later handlers load and where focus
' goes. F3 sets Ripeti and opens another form, and F8 or F9 reload the contact list.
Option Strict Off
Option Explicit On
Partial Public Class ImportaFEIVA_VEN
	Inherits System.Windows.Forms.Form
	
	
	Private Sub DataTipoAnagr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTipoAnagr.KeyPress
		' KeyAscii 13 is Enter and 9 is Tab; every KeyPress handler here treats both as confirming
		' the field.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Focus moves on to Command9 only when a contact type id passes the IsNt check;
			' otherwise the box keeps focus.
			If Not IsNt(C_Tipo_Contatto) Then
				DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
				Command9.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub DataPagamto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPagamto.Enter
		
		' A missing payment id becomes 0, so CaricaValore is always called with a numeric key.
		If IsNt(C_Pagamento) Then
			C_Pagamento = 0
		End If
		
		DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
		With DataPagamto
			
			' Selecting the whole text lets the next typed characters replace the shown
			' description.
			DataPagamto.Select(0, Len(DataPagamto.Text))
		End With
	End Sub
	
	Private Sub DataPagamto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPagamto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(C_Pagamento) Then
				DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
				' Focus skips the contact type box when a type is already set, and goes to
				' DataTipoAnagr when one still has to be chosen.
				If Not IsNt(C_Tipo_Contatto) Then
					DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
					Command9.Focus()
				Else
					DataTipoAnagr.Focus()
				End If
			End If
		End If
	End Sub
	
	
	Private Sub DataPagamto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataPagamto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.Shift
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.F3
				
				' Shift = 0 limits this to plain F3; Ripeti is set before LoadForm opens the
				' payment conditions form, and the cursor shows AppStarting while it loads.
				If Shift = 0 Then
					'Ripetiamo l' input
					Ripeti = True
					
					Me.Cursor = System.Windows.Forms.Cursors.AppStarting
					LoadForm("CondizioniPagamento", True)
					Me.Cursor = System.Windows.Forms.Cursors.Default
					
				End If
				
				
		End Select
	End Sub
	Private Sub DataPagamto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataPagamto.SelectionChangeCommitted
		' With nothing selected the stored id and the temp table stay as they were.
		If DataPagamto.SelectedValue Is Nothing Then Exit Sub
		C_Pagamento = DataPagamto.SelectedValue
		DataPagamto.Text = DataPagamto.GetItemText(DataPagamto.SelectedItem)
		
		If Not IsNt(C_Pagamento) Then
			
			' The id is written into row ID 1 of the temp table named FE_Temp plus NomePc, with
			' the id concatenated into the SQL text.
			sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
			cn.Execute(sql)
			
		End If
		DataTipoAnagr.Focus()
	End Sub
	
	
	Private Sub DataPag_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPag.Enter
		' An empty payment date defaults to the document date in DataDoc.
		If IsNt((DataPag.Text)) Then
			DataPag.Text = DataDoc.Text
		End If
		With DataPag
			
			
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DataPag_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPag.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FlDateOK As Boolean
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Handled = True keeps the Enter or Tab character from reaching the text box.
			eventArgs.Handled = True
			Dim DataInserita As String = DataPag.Text
			' Formatta_data reports validity in FlDateOK; on failure the text is selected for
			' retyping, and on success DataInserita is written back to the box.
			Formatta_data(DataInserita, FlDateOK)
			If FlDateOK = False Then
				With DataPag
					.Select(0, Len(.Text))
				End With
				Exit Sub
			Else
				
				DataPag.Text = DataInserita
				' The extra check runs only when C_ProgettoR is set; if DataDefinitivaLeggi
				' rejects the date, S_WrongDate is shown and focus stays on the date.
				If Not IsNt(C_ProgettoR) Then
					
					If DataDefinitivaLeggi(CDate(DataPag.Text)) Then
						
						
					Else
						MsgBox(S_WrongDate, MsgBoxStyle.Critical)
						DataPag.Focus()
						Exit Sub
					End If
				End If
				
				DCBItem.Focus()
			End If
		End If
	End Sub
	
	Private Sub DCConto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcConto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.Shift
		' Plain F8 loads contacts whose NomeSocietà, Badge or the two joined by a space contain
		' the typed text, passed through Controlla_Likestringa first; typing "ros" lists every
		' contact with "ros" in either field.
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " FROM contatti "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
			sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
			sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
			
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			Call CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
			
			' From here On Error Resume Next ignores any error while restoring the text of the
			' current contact.
			On Error Resume Next
			DcConto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
		End If
		' Plain F9 loads the contact list without a text filter: only type 42 when Nome_Azienda
		' contains "ipsia", otherwise the listed type ids plus every type above 24.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			If Nome_Azienda Like "*ipsia*" Then
				sql = "Select  "
				sql = sql & vbCrLf & " IdContatto, "
				sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
				sql = sql & vbCrLf & " FROM contatti "
				sql = sql & vbCrLf & " Where "
				sql = sql & vbCrLf & " idTipoanagrafica = 42 "
				
				sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
				Call CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
			Else
				sql = "Select  "
				sql = sql & vbCrLf & " IdContatto, "
				sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
				sql = sql & vbCrLf & " FROM contatti "
				sql = sql & vbCrLf & " Where "
				sql = sql & vbCrLf & " idTipoanagrafica = 1 "
				sql = sql & vbCrLf & " OR idTipoanagrafica = 3 "
				sql = sql & vbCrLf & " OR idTipoanagrafica = 5 "
				sql = sql & vbCrLf & " OR idTipoanagrafica = 9 "
				sql = sql & vbCrLf & " OR idTipoanagrafica = 10 "
				sql = sql & vbCrLf & " OR idTipoanagrafica = 19 "
				sql = sql & vbCrLf & " OR idTipoanagrafica = 21 "
				sql = sql & vbCrLf & " OR idTipoanagrafica > 24 "
				sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
				Call CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
			End If
			
			On Error Resume Next
			DcConto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
		End If
		' F3 clears the chosen contact, sets Ripeti, opens the "anagrafica" form and hides this
		' one.
		If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
			Ripeti = True
			C_ContattoPag = 0
			LoadForm("anagrafica", True)
			Me.Hide()
		Else
			
		End If
	End Sub
	Private Sub DCConto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcConto.SelectionChangeCommitted
		If DcConto.SelectedValue Is Nothing Then
			Exit Sub
		Else
			On Error Resume Next
			' The selected value becomes the contact id; focus moves on to Button2.
			C_ContattoPag = DcConto.SelectedValue
			DcConto.Text = CStr(DcConto.GetItemText(DcConto.SelectedItem))
			Button2.Focus()
		End If
	End Sub
	Private Sub DCConto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcConto.Enter
		On Error Resume Next
		' On entry the box shows the current contact again and selects it all, so typing starts a
		' new search.
		If Not IsNt(C_ContattoPag) Then
			DcConto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
		End If
		
		With DcConto
			
			
			DcConto.Select(0, Len(DcConto.Text))
		End With
	End Sub
	Private Sub DCConto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcConto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			On Error Resume Next
			' Enter or Tab keeps focus here only when F_UsaContatto says the account needs a
			' contact and none is chosen; otherwise focus moves to Command8.
			If F_UsaContatto(C_contoPag) Then
				If IsNt((C_ContattoPag)) Then
					Exit Sub
				End If
			End If
			Command8.Focus()
			
		End If
	End Sub
	Private Sub DcConto_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcConto.Leave
		' Leaving the box without a contact changes neither the account nor the texts.
		If IsNt(C_ContattoPag) Then
			Exit Sub
		End If
		
		
		
		If IsNt(C_contoPag) Then
			C_contoPag = 0
		End If
		If Not IsNt(C_contoPag) Then
			' For badge accounts the account is kept, N_Badge is reloaded from F_Badge, both texts
			' show the names with badge, and the handler ends.
			If F_UsaBadge(C_contoPag) Then
				If Not IsNt(C_ContattoPag) Then
					N_Badge = ""
					N_Badge = F_Badge(C_ContattoPag)
					DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
					DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
					'COLLEGAMENTO OK
					On Error Resume Next
				End If
				Exit Sub
			End If
		End If
		
		' For other accounts the account id is replaced by the IDConto of the contact's
		' tipoanagrafica row, found through the join on IdTipoAnagrafica; if no row matches, the
		' id stays as it was.
		If F_UsaBadge(C_contoPag) = False Then
			TblInput = "SELECT "
			TblInput = TblInput & vbCrLf & "tipoanagrafica.IdTipoAnagrafica"
			TblInput = TblInput & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
			TblInput = TblInput & vbCrLf & ",  tipoanagrafica.IDConto"
			TblInput = TblInput & vbCrLf & ",  tipoanagrafica.idconto1"
			TblInput = TblInput & vbCrLf & ",  contatti.IdContatto  "
			TblInput = TblInput & vbCrLf & " FROM contatti "
			TblInput = TblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
			TblInput = TblInput & vbCrLf & " where idcontatto = " & C_ContattoPag
			rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd21.EOF = False Then
				C_contoPag = rrcd21.Fields("idconto").Value
				' rrcd21 is closed on both branches, so the next Leave can open it again.
				rrcd21.Close()
				If Not IsNt(C_contoPag) Then
					DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
				End If
				DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
			Else
				rrcd21.Close()
			End If
		Else
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
		End If
	End Sub
	Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
		' KeyValue 46 is the Delete key; it clears both the account id and its text.
		If e.KeyValue = 46 Then 'CANC
			C_contoPag = 0
			DCBItem.Text = ""
		Else
			Exit Sub
		End If
	End Sub
	Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
		If DCBItem.SelectedValue Is Nothing Then
			Exit Sub
		Else
			
			' The selected value becomes the account id, and the rest of the handler branches on
			' it.
			C_contoPag = DCBItem.SelectedValue
			DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
			
			' Without an account, focus returns to the payment date.
			If IsNt(C_contoPag) Then
				DataPag.Focus()
			Else
				If Not IsNt(C_contoPag) Then
					
					
					' Badge accounts make DcConto usable and white without moving focus. Accounts
					' that need no contact clear C_ContattoPag and go to Command8. The rest move
					' focus into DcConto.
					If F_UsaBadge(C_contoPag) Then
						DcConto.Enabled = True
						DcConto.Visible = True
						DcConto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					Else
						If F_UsaContatto(C_contoPag) = False Then
							C_ContattoPag = 0
							Command8.Focus()
							Exit Sub
						Else
							DcConto.Enabled = True
							DcConto.Focus()
							
						End If
					End If
					
				End If
				Exit Sub
				Call MsgBox(Err.Description)
				Resume Next
			End If
		End If
	End Sub
	Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		On Error Resume Next
		
		' An account can be entered only after DataPag and Data both hold valid dates; focus goes
		' back to the first one that does not.
		If Not IsDate(DataPag.Text) Then
			DataPag.Focus()
			Exit Sub
		End If
		If Not IsDate(Data.Text) Then
			Data.Focus()
			Exit Sub
		End If
		
		
		If Not IsNt(C_contoPag) Then
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
		End If
		
		With DCBItem
			
			
			DCBItem.Select(0, Len(DCBItem.Text))
		End With
	End Sub
	Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			' Enter with no account sends focus back to the payment date.
			If IsNt(C_contoPag) Then
				DataPag.Focus()
				Exit Sub
			End If
			If Not IsNt((C_contoPag)) Then
				Variabile_passaggio = C_Conto
				' Same three cases as a committed selection: the badge case enables DcConto and
				' stops, no-contact accounts go to Command8, and the rest move focus to DcConto.
				If F_UsaBadge(C_contoPag) Then
					DcConto.Enabled = True
					DcConto.Visible = True
					DcConto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					Exit Sub
				Else
					If F_UsaContatto(C_contoPag) = False Then
						C_ContattoPag = 0
						Command8.Focus()
						Exit Sub
					End If
					DcConto.Enabled = True
					DcConto.Focus()
				End If
			End If
		End If
	End Sub
End Class
