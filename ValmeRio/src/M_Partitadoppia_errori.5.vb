' Handlers for a form that enters and corrects the rows of one double-entry transaction in
' partitadoppia, identified by N_transizione and Sede_Passaggio or by a grid row's idtransazione.
' Choosing a project sets the shared fields C_ProgettoRendiconto, C_SedeComp and C_SedeAmm, and
' reloads the item and currency lists. Enter or Tab moves focus through the date, report date,
' invoice and amount fields, and each field validates its value before passing focus on. Saving
' goes through Aggiorna and is refused while IsNt reports either balance box as holding a value.
' Deletion removes a whole transaction unless any of its rows is checked, then detaches linked
' payments and receipts.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class M_Partitadoppia_errori
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' The old project is kept before it is overwritten, so Visualizza_errore runs only when the
	''' selection really changes to another project.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		
		If DcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		End If
		C_progettorendiconto_old = C_ProgettoRendiconto
		C_ProgettoRendiconto = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		CaricaDcBItem()
		If C_ProgettoRendiconto <> C_progettorendiconto_old Then
			Visualizza_errore()
		End If
		' The site lookup, currency load and jump to ComboSede run only for project ids above
		' 10000001.
		If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
			C_SedeComp = Sede_progetto(C_ProgettoRendiconto)
			
			If Not IsNt(C_SedeComp) Then
				' The administrative site takes the project's site only while it is unset, so a
				' site the user already chose is kept.
				If IsNt(C_SedeAmm) And Not IsNt(C_SedeComp) Then
					C_SedeAmm = C_SedeComp
				End If
				ComboSede.Text = ""
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
			End If
			Carica_Valuta()
			ComboSede.Focus()
		End If
		
	End Sub

	
	''' <summary>
	''' Rewrites the currency of every row of the current transaction at Sede_Passaggio. It does
	''' nothing while C_Valuta is empty, and Resume Next ignores database errors.
	''' </summary>
	Private Sub Correggi_Valuta()
		On Error Resume Next
		If IsNt(C_Valuta) Then Exit Sub
		
		sql = "update partitadoppia set idValuta=" & C_Valuta & " where NumeroTransazione=" & N_transizione & " and " & "idsede=" & Sede_Passaggio
		cn.Execute((sql))
		
	End Sub
	
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		
		If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
		C_SedeAmm = ComboSedeAmm.SelectedValue
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
		If Not IsNt(C_SedeAmm) Then
			Data.Focus()
		End If
		
	End Sub

	
	''' <summary>
	''' Entering the site box before a project is chosen sends focus back to the project. Otherwise
	''' it fills in the default site and selects all the text, so typing replaces it.
	''' </summary>
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		
		If IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		If IsNt(C_SedeAmm) And Not IsNt(C_SedeComp) Then
			C_SedeAmm = C_SedeComp
		End If
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
		
	End Sub

	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter (13) and Tab (9) are swallowed, and focus moves to DcBItem only once a site is
		' set.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNt(C_SedeAmm) Then
				DcBItem.Focus()
			End If
			
		End If
		
	End Sub

	''' <summary>
	''' Chiudi starts False and becomes True only after a confirmed, error-free Aggiorna.
	''' Command3_Click reads it to decide whether to close the form.
	''' </summary>
	Private Sub SalvaChiudi()
		On Error Resume Next
		
		If Not IsNt(saldoeuro.Text) Or Not IsNt(saldo.Text) Then
			MsgBox(S_WrongBalance)
			Data.Focus()
			Prepara_inserimento()
		Else


			Chiudi = False
			If MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
				' Err is cleared first so that Err.Number afterwards reflects only an error raised
				' inside Aggiorna and resumed here. Setting the cursor does not reset Err.
				Err.Clear()
				Aggiorna()
				Me.Cursor = System.Windows.Forms.Cursors.Default 'Cursore
				If Err.Number <> 0 Then
					MsgBox(Err.Description, MsgBoxStyle.Critical)
					Exit Sub
				End If
				Chiudi = True
				Me.Close()
			Else
				Prepara_inserimento()
			End If
		End If
	End Sub


	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		On Error Resume Next
		Me.Close()
	End Sub


	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		On Error Resume Next
		' When IsNt treats the row count as empty, the form closes without validating or saving.
		If IsNt((DataGrid2.Rows.Count)) Then
			Me.Close()
		Else
			DataGrid2.Rows(0).Selected = True
			On Error Resume Next
			If Not IsNt(saldoeuro.Text) Or Not IsNt(saldo.Text) Then
				MsgBox(S_WrongBalance)
				Data.Focus()
				Prepara_inserimento()
			Else
				PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
				' PosDgv1 is reset to 0 first, so if CurrentRow is Nothing the failing read is
				' resumed past and 0 remains. The row and scroll index are kept for restoring the
				' grid position.
				PosDgv1 = 0
				PosDgv1 = DataGrid2.CurrentRow.Index
				' The transaction date is checked against the report date, project and site before
				' anything is written.
				If Not ControllaDate(Data.Text, Data_report.Text, C_ProgettoRendiconto, Sede_Passaggio) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Data.Focus()
					Exit Sub
				End If


				Me.Cursor = System.Windows.Forms.Cursors.AppStarting 'hour

				Err.Clear()
				Aggiorna()
				Me.Cursor = System.Windows.Forms.Cursors.Default 'Cursore
				If Err.Number <> 0 Then
					MsgBox(Err.Description, MsgBoxStyle.Critical)
					Exit Sub
				End If
				Me.Close()
				Exit Sub
			End If

		End If

	End Sub

	''' <summary>
	''' Deletes every partitadoppia row of the selected transaction after two checks on Spunta.
	''' Until Resume Next is set later, any error jumps to ControllaVar, which simply ends the
	''' handler.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim Risposta As String = ""
		'controlla che si sia spuntato qualche rcd
		On Error GoTo ControllaVar
		
		If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value) Then GoTo ControllaVar
		' Grouping by spunta and keeping only -1 or 1 returns a row when at least one row of this
		' transaction number and site is checked, and that blocks deletion.
		TblInput = "select spunta from partitadoppia where " & "NumeroTransazione = " & N_transizione
		TblInput = TblInput & " and " & "idsede = " & Sede_Passaggio
		TblInput = TblInput & " GROUP BY partitadoppia.Spunta "
		TblInput = TblInput & " having ( spunta = -1 or spunta=1)"
		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			MsgBox(S_WarnRcdSpuntatoNoDel)
			Close_rrcd()
			Exit Sub
		End If
		rrcd0.Close()
		Risposta = MsgBox(S_SicuroCancella(), MsgBoxStyle.YesNo + MsgBoxStyle.Question)
		If Not Risposta = MsgBoxResult.Yes Then Exit Sub
		If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value) Then
			On Error Resume Next
			' The second check works by idtransazione and blocks on any Spunta value that IsNt
			' does not treat as empty, not only -1 or 1.
			TblInput = "select spunta from partitadoppia where " & "idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
			
			TblInput = TblInput & " GROUP BY partitadoppia.Spunta order by spunta"
			rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While Not rrcd0.EOF
				If Not IsNt(rrcd0.Fields("Spunta").Value) Then
					MsgBox(S_WarnRcdSpuntatoNoDel)
					Close_rrcd()
					Exit Sub
				End If
				rrcd0.MoveNext()
			Loop 
			Close_rrcd()
			'cancella le righe corrispondenti alla transazione
			Err.Clear()
			sql = "delete from partitadoppia where " & "idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
			' Run here rather than through EseguiSqlComm, whose handler resumes and so clears Err.
			cn.Execute(sql)
			If Err.Number <> 0 Then
				MsgBox(Err.Description, MsgBoxStyle.Critical)
				Exit Sub
			End If
			' After the rows are deleted, supplier payments and client receipts that pointed to
			' the transaction get their paid amount, transaction and site set to 0, so they can be
			' linked again.
			sql = "update  fornitoripagamenti set importopagato = 0, idtransazione = 0, idsede = 0 "
			sql = sql & vbCrLf & " where idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
			EseguiSqlComm(sql)
			sql = "update  clientiincassi set importopagato = 0, idtransazione = 0, idsede = 0 "
			sql = sql & vbCrLf & " where idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
			EseguiSqlComm(sql)
			On Error Resume Next
			PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid2.CurrentRow.Index
			' Balances are recomputed after the deletion, so the check below sees the remaining
			' rows.
			Calcola_balance()
			Prepara_inserimento()
			Ridimensiona()
			' When both balances come out empty, the user is offered the chance to save and close
			' at once. SalvaChiudi reports success through Chiudi.
			If IsNt(saldoeuro.Text) And IsNt(saldo.Text) Then
				Risposta = MsgBox(S_SalvoPn, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
				If Risposta = MsgBoxResult.Yes Then
					SalvaChiudi()
					If Chiudi = True Then
						Me.Close()
					End If
					Exit Sub
				End If
			Else
				Prepara_inserimento()
			End If
			If IsNt((DataGrid2.Rows.Count)) Then
				On Error Resume Next
				PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
				PosDgv1 = 0
				PosDgv1 = DataGrid2.CurrentRow.Index
				Prepara_inserimento()
			End If
		End If
		Exit Sub
ControllaVar:
	End Sub


	''' <summary>
	''' Formatta_data rewrites the text in place and reports success through message. On failure the
	''' text is selected for retyping. On success the date must also pass ControllaDate before focus
	''' moves to the report date.
	''' </summary>
	Private Sub Data_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Data.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim message As Boolean
		If KeyCode = System.Windows.Forms.Keys.Return Or KeyCode = System.Windows.Forms.Keys.Tab Then
			Dim DataFormattata As String = Data.Text
			Formatta_data(DataFormattata, message)
			If message = False Then
				With Data
					.Select(0, Len(.Text))
				End With
				Data.Focus()
			Else
				Data.Text = DataFormattata
				If Not ControllaDate(Data.Text, Data_report.Text, C_ProgettoRendiconto, Sede_Passaggio) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Data.Focus()
					Exit Sub
				End If

				Data_report.Focus()
			End If
		End If
		
	End Sub

	''' <summary>
	''' The report date can be entered only once Data holds a valid date accepted by
	''' DataDefinitivaLeggi. An empty report date defaults to the transaction date.
	''' </summary>
	Private Sub Data_report_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
		
		On Error Resume Next
		If Not IsDate(Data.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data.Focus()
			Exit Sub
		End If
		If DataDefinitivaLeggi(Data.Text) = True Then
		Else
			Data.Focus()
			Exit Sub
		End If
		If Not IsNt(Data.Text) And IsNt(Data_report.Text) Then Data_report.Text = Data.Text
		With Data_report
			.Select(0, Len(.Text))
		End With
		
	End Sub

	Private Sub Data_report_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Data_report.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim message As Boolean
		If KeyCode = System.Windows.Forms.Keys.Return Or KeyCode = System.Windows.Forms.Keys.Tab Then
			Dim DataFormattata As String = Data_report.Text
			Formatta_data(DataFormattata, message)
			If message = False Then
				With Data_report
					.Select(0, Len(.Text))
				End With
				Data_report.Focus()
			Else
				Data_report.Text = DataFormattata
				' A formatted report date earlier than the value returned by LaDataDefProgetto for
				' the project is refused, and focus stays on the field.
				If Data_report.Text < LaDataDefProgetto(C_ProgettoRendiconto) Then
					MsgBox(S_WrongDate)
					Data_report.Focus()
					Exit Sub
				End If
				NumeroFattura.Focus()
			End If
		End If
	End Sub

	Private Sub Description_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		
		If IsNt(C_Conto) Then
			DcBItem.Focus()
			Exit Sub
		End If
		
	End Sub

	
	''' <summary>
	''' An empty description keeps focus here. The reference field is enabled only after a
	''' description is confirmed.
	''' </summary>
	Private Sub Description_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			C_descrizione = Description.Text
			If IsNt(C_descrizione) Then Exit Sub
			Ref_Nr.Enabled = True
			Ref_Nr.Focus()
		End If
	End Sub

	
	''' <summary>
	''' Only the stored C_descrizione is cut to 60 characters, so a 75-character entry keeps its
	''' first 60. The text box still shows all of it.
	''' </summary>
	Private Sub Description_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
		
		If Not IsNt(C_descrizione) Then If Len(C_descrizione) > 60 Then C_descrizione = Mid(C_descrizione, 1, 60)
	End Sub

	Private Sub DataFattura_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter is handled. A bad date keeps focus here when an invoice number exists, and
		' moves on to the project when there is no number, leaving the text as typed.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			Dim message As Boolean
			Dim DataFormattata As String = DataFattura.Text
			Formatta_data(DataFormattata, message)
			If message = False And Not IsNt(NumeroFattura.Text) Then
				DataFattura.Focus()
				With DataFattura
					.Select(0, Len(.Text))
				End With
			ElseIf message = False Then
				DcProgetto.Focus()
			Else
				DataFattura.Text = DataFormattata
				DcProgetto.Focus()
			End If
		End If
		
	End Sub
	''' <summary>
	''' Clears the per-line entry fields and resets C_Conto, C_Contatto and C_IdGruppo to 0. It
	''' reloads the contact list as name plus badge and, when Id_Badge is set, fills in that
	''' contact.
	''' </summary>
	Private Sub Azzera()
		DcBItem.Text = ""
		On Error Resume Next
		sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
		sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

		CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
		On Error Resume Next
		Label5.Text = "Contatto"
		Description.Text = ""
		DataCombo2.Text = ""
		DCValute.Text = ""
		Ref_Nr.Text = ""
		Importodepositi.Text = "0,00"
		Importoprelievi.Text = "0,00"
		Eurodepositi.Text = "0,00"
		Europrelievi.Text = "0,00"
		Quantita.Text = ""
		NrRes.Text = ""
		C_Conto = 0
		C_descrizione = ""
		C_Contatto = 0
		C_IdGruppo = 0 ' Group
		On Error Resume Next
		TestoBadge.Text = ""
		If Not IsNt(Id_Badge) Then
			DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge) & " " & F_Badge(Id_Badge)
			TestoBadge.Text = DataCombo2.Text
		End If
	End Sub

	
	Private Sub DcProgetto_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		
		' F8 reloads the project list with projects that are not closed and whose short title
		' contains the typed text, passed through Controlla_Likestringa. F9 reloads all projects,
		' closed ones included. Both then show the current project's title again.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If

		
	End Sub

	Private Sub Importodepositi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importodepositi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' Text that is not numeric becomes 0. Numeric text goes through ControllaVirgola and
			' is shown with two decimals.
			If IsNumeric(Importodepositi.Text) Then
				ImportoConVirgola = Importodepositi.Text
				ControllaVirgola(ImportoConVirgola)
				Importodepositi.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Importodepositi.Text = FormatNumber(0, 2)
			End If
			' A positive deposit zeroes the withdrawal fields and moves to the deposit amount in
			' euro. A zero or negative deposit moves on to the withdrawal instead.
			If Importodepositi.Text > 0 Then
				Importoprelievi.Text = 0
				Europrelievi.Text = 0
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
			Else
				Importoprelievi.Enabled = True
				Importoprelievi.Focus()
			End If
		End If
		
	End Sub

	''' <summary>
	''' Leaving normalises a numeric amount the same way but does not move focus or replace text
	''' that is not numeric.
	''' </summary>
	Private Sub Importodepositi_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Importodepositi.Leave
		On Error Resume Next
		If IsNumeric(Importodepositi.Text) Then
			ImportoConVirgola = Importodepositi.Text
			ControllaVirgola(ImportoConVirgola)
			Importodepositi.Text = FormatNumber(ImportoConVirgola, 2)
		End If
		
	End Sub

	Private Sub Importoprelievi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importoprelievi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNumeric(Importoprelievi.Text) Then
				ImportoConVirgola = Importoprelievi.Text
				ControllaVirgola(ImportoConVirgola)
				Importoprelievi.Text = FormatNumber(ImportoConVirgola, 2)
			End If
			If Not IsNumeric(Importoprelievi.Text) Then Importoprelievi.Text = FormatNumber(0, 2)
			' Whenever IsNt reports the deposit as holding a value, the deposit wins: the
			' withdrawal is forced to 0 and focus moves to the deposit amount in euro.
			If Not IsNt(Importodepositi.Text) Then
				Importoprelievi.Text = FormatNumber(0, 2)
				Europrelievi.Text = FormatNumber(0, 2)
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
			ElseIf Importoprelievi.Text > 0 Then 
				Eurodepositi.Text = "0,00"
				Importodepositi.Text = "0,00"
				Europrelievi.Enabled = True
				Europrelievi.Focus()
			Else
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
			End If
		End If
	End Sub

	
	''' <summary>
	''' Same normalisation as the KeyPress handler, applied when focus leaves, with no change of
	''' focus.
	''' </summary>
	Private Sub Importoprelievi_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Importoprelievi.Leave
		
		On Error Resume Next
		If IsNumeric(Importoprelievi.Text) Then
			ImportoConVirgola = Importoprelievi.Text
			ControllaVirgola(ImportoConVirgola)
			Importoprelievi.Text = FormatNumber(ImportoConVirgola, 2)
		End If
		
	End Sub

	
	Private Sub NumeroFattura_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
		With NumeroFattura
			.Select(0, Len(.Text))
		End With
	End Sub

	
	Private Sub NumeroFattura_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			DataFattura.Focus()
		End If
		
	End Sub

	
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		' The three options behave as one exclusive group. Only the option being checked reloads
		' the item list; the ones it unchecks skip this branch.
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
			CaricaDcBItem()

		End If
	End Sub

	
	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
			CaricaDcBItem()
		End If
	End Sub

	
	Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
			CaricaDcBItem()
		End If
	End Sub

	
	Private Sub Ref_Nr_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Enter
		
		' A reference cannot be entered before a description, so focus goes back to the
		' description.
		If IsNt(C_descrizione) Then Description.Focus()
		
	End Sub

End Class
