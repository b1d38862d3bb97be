' These event handlers run the keyboard and focus flow of a data-entry form in which the user
' picks a project, a site, an administrative site, an account and a contact. Each combo's
' selection stores its id in a shared field (PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_ContoCp,
' PD_ContattoCp) and then moves focus to the next control. The order is project, then site, then
' administrative site when UsaSedeAmm is set, then account, then contact. F8 and F9 rebuild a
' combo's list with SQL LIKE filters on the typed text, and Delete clears the held id. Missing
' sites and currency fall back to Id_SedeGlobale and that site's currency.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Math

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	
	Private Sub SIDcContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SIDcContatto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' The modifier flags sit above the low 16 bits of KeyData, so integer division keeps only
		' them. For Shift+F8, KeyData is &H10000 Or &H77, which gives 1; Shift = 0 means no Shift,
		' Ctrl or Alt was held.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim i As String
		Dim m As String
		Dim o As String
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.F8
				If Shift = 0 Then
					' The F8 query matches the typed text against the company name, the badge, or
					' both joined by a space, so typed text such as "Acme 12" can match the
					' combined value.
					sql = "SELECT  "
					sql = sql & vbCrLf & " IdContatto, "
					sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
					sql = sql & vbCrLf & " FROM contatti "
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(SIDcContatto.Text) & "%' "
					sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(SIDcContatto.Text) & "%' "
					sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(SIDcContatto.Text) & "%' "
					sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
					CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")
					' On Error Resume Next stays in force for the rest of the procedure. If this
					' lookup fails, the combo keeps the typed filter text instead of the name for
					' the held PD_ContattoCp.
					On Error Resume Next
					SIDcContatto.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
				End If
			Case System.Windows.Forms.Keys.Delete
				If Shift = 0 Then
					On Error Resume Next
					' The contact id, the original badge, the badge id and the text are cleared
					' together, so no badge from the old contact remains.
					PD_ContattoCp = 0
					P_BadgeOri = ""
					Id_Badge = 0
					SIDcContatto.Text = ""
				End If
			Case System.Windows.Forms.Keys.F3
				If Shift = 0 Then
					' RipetiSI is set and Id_Fornitore is cleared before the "anagrafica" form is
					' loaded and this form is hidden.
					RipetiSI = True
					Id_Fornitore = 0
					TreatForms.LoadForm("anagrafica", True)
					Me.Hide()
				End If
			Case Else
				
		End Select
	End Sub
	
	
	Private Sub SIDCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIDCBItem.SelectionChangeCommitted
		' When nothing is selected, the handler returns early and PD_ContoCp keeps its previous
		' value.
		If SIDCBItem.SelectedValue Is Nothing Then Exit Sub
		On Error Resume Next
		PD_ContoCp = SIDCBItem.SelectedValue
		SIDCBItem.Text = SIDCBItem.GetItemText(SIDCBItem.SelectedItem)
		' If the chosen account uses neither a badge nor a contact, the contact fields are cleared
		' and focus skips back to SIData. Otherwise the contact combo is enabled and receives
		' focus.
		If IsNt(PD_ContoCp) = False Then
			If F_UsaBadge(PD_ContoCp) = False And F_UsaContatto(PD_ContoCp) = False Then
				PD_ContattoCp = 0
				P_BadgeOri = ""
				SIDcContatto.Text = ""
				SIData.Focus()
				Exit Sub
			End If
		End If
		SIDcContatto.Enabled = True
		SIDcContatto.Focus()
	End Sub
	
	
	Private Sub SIDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDCBItem.Enter
		On Error Resume Next
		' Focus is sent back to the first date box without a valid date, SIData first and then
		' SIData_report. The account text is selected only when both dates are valid.
		If IsDate(SIData.Text) = False Then
			SIData.Focus()
		Else
			If IsDate(SIData_report.Text) = False Then
				SIData_report.Focus()
			Else
				With SIDCBItem
					SIDCBItem.Select(0, Len(SIDCBItem.Text))
				End With
			End If
		End If
	End Sub
	Private Sub SIDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SIDCBItem.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) is consumed and runs the same badge/contact test as a selection
		' commit. It uses the PD_ContoCp already held rather than the combo's current value.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			eventArgs.Handled = True
			If IsNt(PD_ContoCp) = False Then
				If F_UsaBadge(PD_ContoCp) = False And F_UsaContatto(PD_ContoCp) = False Then
					PD_ContattoCp = 0
					P_BadgeOri = ""
					SIDcContatto.Text = ""
					SIData.Focus()
					Exit Sub
				End If
			End If
			SIDcContatto.Focus()
		End If
	End Sub
	
	
	Private Sub SIDCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SIDCBItem.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim i As String
		Dim m As String
		Dim o As String
		Dim r As Object
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Delete
				If Shift = 0 Then
					On Error Resume Next
					PD_ContoCp = 0
					SIDCBItem.Text = ""
				End If
			' F8 lists accounts of project 10000001 only, while F9 also lists accounts of the
			' selected project. Both keys share the exclusions, the text filter and the ordering.
			Case System.Windows.Forms.Keys.F8
				If Shift = 0 Then
					sql = "SELECT  "
					sql = sql & vbCrLf & " Idconto, "
					If SAOption10.Checked = False Then
						sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
					Else
						sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
					End If
					sql = sql & vbCrLf & " FROM conti "
					sql = sql & vbCrLf & " where ("
					sql = sql & vbCrLf & " (idprogetto = 10000001) "
					sql = sql & vbCrLf & " )"
					' Accounts whose report code ends in ".0" are left out. For example, "4.0" is
					' excluded but "4.10" is kept.
					sql = sql & vbCrLf & " and not (contoreport like '%.0')"
					' The NOT group always holds the three fixed account ids. Each optional id is
					' ORed in only when IsNt returns False for it, and the closing parenthesis at
					' the end must stay after the last optional clause.
					sql = sql & vbCrLf & " and NOT("
					sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
					sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
					sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
                    If IsNt(Id_ContoIntroiti) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    End If
                    If IsNt(F_DareIntroitiDonor) = False Then
                        sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    End If
                    If IsNt(F_AvereIntroitiDonor) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    End If
                    If IsNt(F_AvereIntroitiLocoDonor) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    End If

                    If IsNt(F_ContoTransfersDaLoco) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    End If
                    If IsNt(F_ContoInviiDaloco) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    End If
                    If IsNt(F_ContoInviiTraloco) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    End If
                    sql = sql & vbCrLf & ") "
                    ' The typed text is matched against the name, the report code, or the name
                    ' followed by a space and the report code.
                    sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(SIDCBItem.Text) & "%' "
                    sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(SIDCBItem.Text) & "%' "
                    sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(SIDCBItem.Text) & "%' )"

					' The ORDER BY uses the same concatenation as the displayed column chosen by
					' SAOption10, so the list is sorted by the text the user sees.
					If SAOption10.Checked = False Then
						sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport  "
					Else
						sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
					End If
					
					
					
					CaricaCB(SIDCBitem, sql, "NomeConto", "idconto")
					On Error Resume Next
					' After the list reloads, the text is restored from PD_ContoCp, using the same
					' column order as the list, so the typed filter does not stay in the box.
					SIDCBItem.Text = CaricaValore("conti", If(SAOption10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", PD_ContoCp)
				End If
			Case System.Windows.Forms.Keys.F9
				If Shift = 0 Then
					sql = "SELECT  "
					sql = sql & vbCrLf & " Idconto, "
					If SAOption10.Checked = False Then
						sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
					Else
						sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
					End If
					sql = sql & vbCrLf & " FROM conti "
					sql = sql & vbCrLf & " where ("
					sql = sql & vbCrLf & " (idprogetto = 10000001) "
					' The selected project's accounts are added only when IsNt(PD_ProgR) is False.
					' Otherwise F9 gives the same list as F8.
					If IsNt(PD_ProgR) = False Then
						sql = sql & vbCrLf & " or "
						sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
					End If
					sql = sql & vbCrLf & " )"
					sql = sql & vbCrLf & " and not (contoreport like '%.0')"
					sql = sql & vbCrLf & " and NOT("
					sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
					sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
					sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
                    If IsNt(Id_ContoIntroiti) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    End If
                    If IsNt(F_DareIntroitiDonor) = False Then
                        sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    End If
                    If IsNt(F_AvereIntroitiDonor) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    End If
                    If IsNt(F_AvereIntroitiLocoDonor) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    End If
                    If IsNt(F_ContoTransfersDaLoco) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    End If
                    If IsNt(F_ContoInviiDaloco) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    End If
                    If IsNt(F_ContoInviiTraloco) = False Then
                        sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    End If
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(SIDCBItem.Text) & "%' "
                    sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(SIDCBItem.Text) & "%' "
                    sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(SIDCBItem.Text) & "%' )"

                    If SAOption10.Checked = False Then
                        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                    Else
                        sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
                    End If
					
					
					CaricaCB(SIDCBItem, sql, "NomeConto", "idconto")
					On Error Resume Next
					SIDCBItem.Text = CaricaValore("conti", If(SAOption10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", PD_ContoCp)
				End If
			Case Else
				
		End Select
	End Sub
	
	Private Sub SIDCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDCBItem.Leave
		
		' For an account that uses badges, the held contact id becomes the badge id and its badge
		' is read. The contact text is then loaded by matching that badge with CaricaLikeValore.
		' When no contact id is held, the previous P_BadgeOri is reused.
		If IsNt(PD_ContoCp) = False Then
			If F_UsaBadge(PD_ContoCp) = True Then
				If IsNt(PD_ContattoCp) = False Then
					Id_Badge = PD_ContattoCp
					P_BadgeOri = F_Badge(Id_Badge)
				End If
				If IsNt(P_BadgeOri) = False Then
					SIDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
				End If
			End If
		End If
	End Sub
	
	Private Sub SIDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SIDcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' Enter or Tab moves on to the site only once a project id is held; otherwise focus
			' stays on the project combo.
			If IsNt(PD_ProgR) = False Then
				SIDcSede.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub SIDcSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIDcSede.SelectionChangeCommitted
		If SIDcSede.SelectedValue Is Nothing Then Exit Sub
		PD_SedeCom = SIDcSede.SelectedValue
		SIDcSede.Text = SIDcSede.GetItemText(SIDcSede.SelectedItem)
		' UsaSedeAmm decides whether the administrative-site step is shown or skipped straight to
		' the account.
		If UsaSedeAmm = True Then
			SIDcSedeAmm.Focus()
		Else
			SIDCBItem.Focus()
		End If
	End Sub
	Private Sub SIDcSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDcSede.Enter
		' For project ids above 10000001, the site is taken from the project and focus moves on at
		' once, so the user cannot edit it there. For other ids the site stays editable with its
		' text selected.
		If PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
			SIDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			' An unset administrative site defaults to Id_SedeGlobale before focus leaves.
			If IsNt(PD_SedeAmm) = True Then
				PD_SedeAmm = Id_SedeGlobale
				SIDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			If UsaSedeAmm = True Then
				SIDcSedeAmm.Focus()
			Else
				SIDCBItem.Focus()
			End If
		Else
			With SIDcSede
				SIDcSede.Select(0, Len(SIDcSede.Text))
			End With
		End If
	End Sub
	Private Sub SIDcSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SIDcSede.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' An unset administrative site defaults to the global site first, so the following
			' check passes and focus can move on.
			If IsNt(PD_SedeAmm) = True Then
				PD_SedeAmm = Id_SedeGlobale
				SIDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			If IsNt(PD_SedeAmm) = False Then
				SIDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
				If UsaSedeAmm = True Then
					SIDcSedeAmm.Focus()
				Else
					SIDCBItem.Focus()
				End If
			End If
		End If
	End Sub
	
	Private Sub SIDcProgetto_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SIDcProgetto.Enter
		' I_PD_Adj.ViewTabPage1 is called each time the project combo gains focus, before its text
		' is selected.
		I_PD_Adj.ViewTabPage1()
		
		With SIDcProgetto
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	Private Sub SIDcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIDcProgetto.SelectionChangeCommitted
		If SIDcProgetto.SelectedValue Is Nothing Then Exit Sub
		Me.Cursor = System.Windows.Forms.Cursors.Default
		PD_ProgR = SIDcProgetto.SelectedValue
		SIDcProgetto.Text = SIDcProgetto.GetItemText(SIDcProgetto.SelectedItem)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Both branches load the same currency list. Only projects other than 10000001 also take
		' their site from Sede_progetto.
		If PD_ProgR = 10000001 Then
			sql = StringaDcValute
			CaricaCB((ICPDValuta), sql, "descrizione", "id")
		Else
			PD_SedeCom = Sede_progetto(PD_ProgR)
			sql = StringaDcValute
			CaricaCB((ICPDValuta), sql, "descrizione", "id")
		End If
		' Unset sites fall back to Id_SedeGlobale, and an unset currency falls back to that global
		' site's currency. These defaults must be set before the texts below are reloaded from the
		' ids.
		If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = Id_SedeGlobale
		If IsNt(PD_SedeCom) = True Then PD_SedeCom = Id_SedeGlobale
		If IsNt(PD_Val) = True Then PD_Val = F_IdValutaSede(Id_SedeGlobale)
		ICPDValuta.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
		' Each combo's text is reloaded from its stored id, so it shows the stored description
		' rather than what was typed.
		SIDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
		SIDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
		SIDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' SICaricaDcBitem runs after the project, sites and currency are set, so it sees the new
		' values before focus moves to the site.
		SICaricaDcBitem()
		SIDcSede.Focus()
	End Sub
	
	Private Sub SIDcSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIDcSedeAmm.SelectionChangeCommitted
		If SIDcSedeAmm.SelectedValue Is Nothing Then Exit Sub
		
		PD_SedeAmm = SIDcSedeAmm.SelectedValue
		SIDcSedeAmm.Text = SIDcSedeAmm.GetItemText(SIDcSedeAmm.SelectedItem)
		' Focus moves to the account only when the committed administrative site is set.
		If IsNt(PD_SedeAmm) = False Then
			
			SIDCBItem.Focus()
		End If
	End Sub
	
	Private Sub SIDcSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDcSedeAmm.Enter
		' Without a project, the administrative-site step is skipped entirely and focus goes to
		' the account.
		If IsNt(PD_ProgR) = True Then
			SIDCBItem.Focus()
		Else
			If IsNt(PD_SedeAmm) = True Then
				PD_SedeAmm = Id_SedeGlobale
				SIDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			SIDcSedeAmm.Select(0, Len(SIDcSedeAmm.Text))
			
			
		End If
		
	End Sub
	
End Class
