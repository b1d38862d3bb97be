' Manages the contact pickers tied to the debit and credit accounts of a transfer form. It loads
' DataCombo2 and DataCombo4 from the contatti table and keeps the form-level ids C_ContoDebito,
' C_ContoCredito, C_ContattoDebito and C_ContattoCredito in step with them. The co-financier
' loaders list only contacts linked to the chosen account through BudgetsCoFinanziati. The
' DataCombo4 handlers fill the list on Enter, filter it on F8, clear it on Delete and resolve a
' choice on selection or the Enter key. When F_UsaBadge reports the credit account as badge-based,
' the chosen contact only supplies a badge via F_Badge; otherwise the contact's tipoanagrafica row
' supplies the credit account, read through the shared sql/TblInput strings and the rrcd21
' recordset on cn, which Close_rrcd releases.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class I_GiroConto
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Fills DataCombo2 with the co-financiers of the debit account, then writes the labels of the
	''' current debit and credit contacts back into both combos.
	''' </summary>
	Private Sub Carica_CoFinanziatoreDebito()
		
		' andiamo a vedere se abbiamo co-finanziatori
		If IsNt(C_ContoDebito) Then
			' Without a debit account there is nothing to filter on, so neither combo is touched,
			' not even DataCombo4.
			Exit Sub
		End If
		
		' Each contact is shown as name and badge joined by a space, e.g. NomeSocietà Alfa with
		' Badge 07 gives Alfa 07; the alias reuses the column name so CaricaCB can display it.
		sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà + ' ' + Badge as NomeSocietà From contatti"
		sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
		sql = sql & vbCrLf & " where "
		' The account id is concatenated as it stands, so with C_ContoDebito = 42 the filter reads
		' idconto =42.
		sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoDebito
		' Grouping on id and label collapses a contact linked to the account by several
		' BudgetsCoFinanziati rows into a single entry.
		sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà + ' ' + Badge "
		sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + contatti.Badge"
		
		' The display member is the joined label and the value member is the contact id, which the
		' selection handlers read back through SelectedValue.
		CaricaCB(DataCombo2, sql, "NomeSocietà", "IdContatto")
		
		If Not IsNt(C_ContattoDebito) Then
			DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
		End If
		' fine budget co-finanziatore.
		
		If Not IsNt(C_ContattoCredito) Then
			DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
		End If
		
	End Sub
	''' <summary>
	''' Same lookup as the debit version, but for the credit account into DataCombo4. With On Error
	''' Resume Next active, a failing load or lookup is skipped and execution moves on.
	''' </summary>
	Private Sub Carica_CoFinanziatoreCredito()
		
		'è un budget?
		
		If IsNt(C_ContoCredito) Then
			Exit Sub
		End If
		' andiamo a vedere se il conto debito ha co-finanziatori
		On Error Resume Next
		sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà + ' ' + Badge as NomeSocietà From contatti"
		sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoCredito
		sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà + ' ' + Badge "
		sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + contatti.Badge"
		
		CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
		
		On Error Resume Next
		If Not IsNt(C_ContattoCredito) Then
			DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + contatti.Badge", "idcontatto", C_ContattoCredito)
		End If
		
	End Sub
	'UPGRADE_WARNING: L'evento DataCombo4.KeyUp può attivarsi quando il form viene caricato Fare clic per ulteriori informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub DataCombo4_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo4.KeyUp
		' Delete clears the credit contact id and its text, then moves on to the credit account
		' field.
		If (eventArgs.KeyCode = System.Windows.Forms.Keys.Delete) And (eventArgs.Shift = 0) Then
			C_ContattoCredito = 0
			DataCombo4.Text = ""
			DcCredito.Focus()
		End If
		
		' F8 narrows the list to contacts whose name, badge or joined label contains the typed
		' text, e.g. typing lfa matches Alfa 07 through the name test.
		If (eventArgs.KeyCode = System.Windows.Forms.Keys.F8) And (eventArgs.Shift = 0) Then
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " From contatti "
			sql = sql & vbCrLf & " where "
			' Controlla_Likestringa is applied to the typed text each time before it is placed
			' inside the quoted LIKE pattern.
			sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo4.Text) & "%' "
			sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo4.Text) & "%' "
			sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo4.Text) & "%' "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			
			CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
			On Error Resume Next
			On Error Resume Next
			' Puts back the label of the stored credit contact after the reload; if the lookup
			' fails, On Error Resume Next leaves the text as it is.
			DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
		End If
	End Sub
	'UPGRADE_WARNING: L'evento DataCombo4.SelectionChangeCommitted può attivarsi quando il form viene caricato Fare clic per ulteriori informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
		
		' Without a selected item there is no contact id to store, so the stored ids are left as
		' they are.
		If DataCombo4.SelectedValue Is Nothing Then
			Exit Sub
		End If
		On Error Resume Next
		
		'Ok abbiamo scelto dalla griglia il conto
		C_ContattoCredito = DataCombo4.SelectedValue
		' Keeps the combo text in step with the chosen item's label.
		DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
		
		'andiamoi a vedere l'idconto legato al contatto
		
		If Not IsNt(C_ContoCredito) Then
			
			' For a badge-based credit account the contact only provides a badge: the account
			' stays as chosen, its label is refreshed and focus jumps to DcCTransitorio without
			' consulting tipoanagrafica.
			If F_UsaBadge(C_ContoCredito) Then
				N_Badge = ""
				If Not IsNt(C_ContattoCredito) Then
					Id_Badge = C_ContattoCredito
					N_BadgeCredito = F_Badge(Id_Badge)
				End If
				DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
				DcCTransitorio.Focus()
				On Error Resume Next
				Exit Sub
			End If
		End If
		If Not IsNt(C_ContattoCredito) Then
			
			' Looks up the contact's registry type, whose IDConto becomes the credit account and
			' replaces any account already set, e.g. a contact whose type has IDConto 15 sets
			' C_ContoCredito to 15.
			TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti" & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoCredito
			rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If Not rrcd21.EOF Then
				C_ContoCredito = rrcd21.Fields("idconto").Value
				Close_rrcd()
				If Not IsNt(C_ContoCredito) Then
					DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
				End If
				DcCTransitorio.Focus()
			Else
				' No type row for the contact: the recordset is closed and the credit account is
				' kept.
				Close_rrcd()
			End If
		ElseIf Not IsNt(C_ContattoCredito) And IsNt(C_ContoCredito) Then
			
			TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti" & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoCredito
			rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If Not rrcd21.EOF Then
				C_ContoCredito = rrcd21.Fields("idconto").Value
				Close_rrcd()
				If Not IsNt(C_ContoCredito) Then
					DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
				End If
				DcCTransitorio.Focus()
			End If
		Else
			' No contact chosen: unless the account is badge-based, the whole credit side is
			' cleared.
			Close_rrcd()
			
			On Error Resume Next
			If Not F_UsaBadge(C_ContoCredito) Then
				C_ContoCredito = 0
				DataCombo4.Text = ""
				N_BadgeCredito = ""
			End If
		End If
		
	End Sub
	'UPGRADE_WARNING: L'evento DataCombo4.Enter può attivarsi quando il form viene caricato Fare clic per ulteriori informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
		If Not IsNt(C_ContoCredito) Then
			
		End If
		' Entering the combo rebuilds its list. A badge-based account gets all contacts;
		' otherwise, when an account exists, the list is filtered by F_IdTipo.
		If F_UsaBadge(C_ContoCredito) Then
			
			sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
			sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
			
			On Error Resume Next
			
			CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
			
			If Not IsNt(C_ContattoCredito) Then
				DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
			End If
			If Not IsNt(N_BadgeCredito) Then
				' When a credit badge is stored, the label is overridden with the contact whose
				' badge matches P_Badge.
				DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_Badge)
			End If
			' Selecting the whole text lets the next keystroke replace it.
			DataCombo4.Select(0, Len(DataCombo4.Text))
			
			
		Else
			If Not IsNt(C_ContoCredito) Then
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
				' F_IdTipo's result goes between FROM and ORDER BY, so it has to be empty or a
				' valid filter clause for contatti.
				sql = sql & F_IdTipo(C_ContoCredito)
				sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
				
				On Error Resume Next
				
				CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
				
				
				If Not IsNt(C_ContattoCredito) Then
					DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
				End If
				
				If Not IsNt(C_ContattoDebito) Then
					DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
				End If
				
				Variabile_passaggio = C_ContoCredito
				
				
				' Publishes the credit account and Conto_Collegato's result through the shared
				' passing variables.
				Variabile_passaggio1 = Conto_Collegato(C_ContoCredito)
				
				
			Else
				' No credit account yet: every contact is offered, and the debit contact's label
				' is restored as well.
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
				sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
				
				CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
				If Not IsNt(C_ContattoCredito) Then
					DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
				End If
				If Not IsNt(C_ContattoDebito) Then
					DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
				End If
				
				
			End If
			DataCombo4.Select(0, Len(DataCombo4.Text))
			
			
		End If
	End Sub
	'UPGRADE_WARNING: L'evento DataCombo4.KeyPress può attivarsi quando il form viene caricato Fare clic per ulteriori informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
		' Only Enter (character code 13) triggers the resolution logic.
		If Asc(e.KeyChar) = 13 Then
			On Error Resume Next
			
			If Not IsNt(C_ContoCredito) Then
				If F_UsaBadge(C_ContoCredito) Then 'Controllo se il conto è dell tipo ha badge
					
					If Not IsNt(C_ContattoCredito) Then
						
						Id_Badge = C_ContattoCredito
						N_BadgeCredito = F_Badge(Id_Badge)
					End If
					' The badge is kept in N_BadgeCredito while the contact id is reset to 0, so a
					' badge account carries a badge rather than a contact.
					C_ContattoCredito = 0
					DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
					DcCTransitorio.Focus()
					Exit Sub
				End If
			End If
			
			' For an ordinary account, the contact's registry type decides the credit account, as
			' in SelectionChangeCommitted.
			If Not IsNt(C_ContattoCredito) And Not F_UsaBadge(C_ContoCredito) Then
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti" & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoCredito
				rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd21.EOF Then
					C_ContoCredito = rrcd21.Fields("idconto").Value
					Close_rrcd()
					If Not IsNt(C_ContoCredito) Then
						DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
					End If
					Close_rrcd()
					DcCTransitorio.Focus()
				Else
					' Unknown type row: the contact is dropped and focus returns to the combo for
					' another choice.
					Close_rrcd()
					C_ContattoCredito = 0
					DataCombo4.Focus()
				End If
				
			ElseIf Not IsNt(C_ContattoCredito) And IsNt(C_ContoCredito) Then
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti" & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoCredito
				rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd21.EOF Then
					C_ContoCredito = rrcd21.Fields("idconto").Value
					Close_rrcd()
					If Not IsNt(C_ContoCredito) Then
						DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
					End If
					DcCTransitorio.Focus()
				Else
					Close_rrcd()
				End If
			Else
				' No usable contact: the credit contact is cleared. A badge account keeps focus in
				' the combo; any other account moves on to DcCTransitorio.
				Close_rrcd()
				C_ContattoCredito = 0
				DataCombo4.Text = ""
				DataCombo4.Focus()
				
				If F_UsaBadge(C_ContoCredito) Then 'Controllo se il conto è dell tipo ha badge
					If Not IsNt(C_ContattoCredito) Then
						
						Id_Badge = C_ContattoCredito
						N_BadgeCredito = F_Badge(Id_Badge)
					End If
					C_ContattoCredito = 0
					DataCombo4.Text = ""
					DataCombo4.Focus()
					
					Exit Sub
				Else
					DcCTransitorio.Focus()
				End If
			End If
			
		End If
	End Sub
End Class
