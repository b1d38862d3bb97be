' Handles the keyboard, focus and selection events of a form for entering a movement with a
' project, sites, a debit account, a credit account, contacts or badges, a currency amount and a
' euro amount. Selections write shared fields such as PD_ProgR, PD_ContoD, PD_ContoCp,
' PD_ContattoD, PD_SedeCom, PD_SedeAmm and PD_Val. Leave and KeyPress handlers then read those
' fields to choose the next control to focus. Enter and Tab are swallowed and replaced by explicit
' Focus calls, so the field order lives in this code. Lookups go through CaricaValore, and contact
' queries go through the shared recordset rrcd21 over cn.
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' On Enter or Tab, resolves the debit contact into a badge or an account. When the debit
	''' account uses badges, the typed value is stored as a badge and the contact is cleared.
	''' Otherwise the contact's anagraphic type supplies the debit account.
	''' </summary>
	Private Sub GCDcContatto2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GCDcContatto2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			' From here on, a failing lookup or recordset call does not raise; execution moves on
			' to the next statement.
			On Error Resume Next
			eventArgs.Handled = True
			
			If Not IsNothing.IsNt((PD_ContoD)) Then
				' For badge accounts the contact id is reused as the badge id. PD_ContattoD is
				' then reset to 0, so the branches below cannot treat it as a contact.
				If ValutaIdeale.F_UsaBadge(PD_ContoD) Then
					If Not IsNothing.IsNt((PD_ContattoD)) Then
						Id_Badge = PD_ContattoD
						PD_BadgeD = Funzioni_leggi_conto_fornitori.F_Badge(Id_Badge)
					End If
					PD_ContattoD = 0
					GCDCDebito.Text = (CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD))
					GCDescrizione.Focus()
					Exit Sub
				End If
			End If
			
			' VB's And does not short-circuit, so F_UsaBadge runs even when no contact is set.
			' Badge accounts with a set account already exited above, so this branch covers a
			' contact on a non-badge or unset account.
			If Not IsNothing.IsNt((PD_ContattoD)) And ValutaIdeale.F_UsaBadge(PD_ContoD) = 0 Then
				' The debit account becomes the IDConto of the contact's tipoanagrafica row. This
				' replaces any account chosen before.
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & " tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & PD_ContattoD
				' rrcd21 is shared, so every path closes it before it can be opened again.
				rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd21.EOF = False Then
					PD_ContoD = rrcd21.Fields("idconto").Value
					rrcd21.Close()
					If Not IsNothing.IsNt((PD_ContoD)) Then
						GCDCDebito.Text = (CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD))
					End If
					GCDescrizione.Focus()
				Else
					rrcd21.Close()
					' If no contact row matches, the contact is cleared and focus stays on the
					' contact field so it can be typed again.
					PD_ContattoD = 0
					GCDcContatto2.Focus()
				End If
				Exit Sub
			End If
			' The branch above exits whenever a contact is set and F_UsaBadge gives 0. This branch
			' therefore runs only when F_UsaBadge is nonzero for an unset account.
			If Not IsNothing.IsNt((PD_ContattoD)) And IsNothing.IsNt((PD_ContoD)) Then
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & " tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & PD_ContattoD
				rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd21.EOF = False Then
					PD_ContoD = rrcd21.Fields("idconto").Value
					rrcd21.Close()
					If Not IsNothing.IsNt((PD_ContoD)) Then
						GCDCDebito.Text = (CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD))
					End If
					GCDescrizione.Focus()
				Else
					rrcd21.Close()
				End If
			Else
				' Unlike the first badge branch, focus returns to the contact field here instead
				' of moving on to the description.
				If ValutaIdeale.F_UsaBadge(PD_ContoD) Then
					If Not IsNothing.IsNt((PD_ContattoD)) Then
						Id_Badge = PD_ContattoD
						PD_BadgeD = Funzioni_leggi_conto_fornitori.F_Badge(Id_Badge)
					End If
					PD_ContattoD = 0
					GCDcContatto2.Focus()
				End If
			End If
			
		End If
		
	End Sub
	''' <summary>
	''' Only a committed selection changes PD_ContoCp; typing in the combo alone does not.
	''' </summary>
	Private Sub GCDcCredito_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDcCredito.SelectionChangeCommitted
		If Not (GCDcCredito.SelectedValue Is Nothing) Then
			PD_ContoCp = GCDcCredito.SelectedValue
			GCDcCredito.Text = GCDcCredito.GetItemText(GCDcCredito.SelectedItem)
			GCDcCTransitorio.Focus()
		End If
	End Sub
	Private Sub GCDcCredito_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcCredito.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			' With no credit account set, the key is still swallowed, so focus stays on the combo.
			If Not IsNothing.IsNt((PD_ContoCp)) Then
				GCDcCTransitorio.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Chooses the next field after the credit account. No account leads to the contact field. A
	''' badge account enables the contact field. A non-badge account clears the badge and contact,
	''' then asks IdContoLeggi whether a contact is needed: if not, focus moves on to the transitory
	''' field.
	''' </summary>
	Private Sub GCDcCredito_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GCDcCredito.Leave
		
		If IsNothing.IsNt((PD_ContoCp)) Then
			GCDcContatto4.Focus()
			Exit Sub
		End If
		
		If Not IsNothing.IsNt((PD_ContoCp)) Then
			' The account and its linked account are placed in the Variabile_passaggio fields
			' before leaving, where other code can read them.
			Variabile_passaggio = PD_ContoCp
			Variabile_passaggio1 = Conto_Collegato(PD_ContoCp)
			
			If ValutaIdeale.F_UsaBadge(PD_ContoCp) Then
				GCDcContatto4.Enabled = True
				GCDcContatto4.Focus()
				Exit Sub
			Else
				PD_BadgeC = ""
				PD_ContattoC = 0
				GCDcContatto4.Text = ""
				If Not Funzioni_leggi_conto_fornitori.IdContoLeggi(PD_ContoCp, Conto_Collegato(PD_ContoCp)) Then
					PD_ContattoC = 0
					GCDcCTransitorio.Enabled = True
					GCDcCTransitorio.Focus()
					Exit Sub
				Else
					
					GCDcContatto4.Enabled = True
					GCDcContatto4.Focus()
				End If
			End If
		End If
		
		If Not IsNothing.IsNt((PD_ContoCp)) Then
			If ValutaIdeale.F_UsaBadge(PD_ContoCp) Then
				GCDcContatto4.Focus()
			End If
		End If
		
	End Sub
	''' <summary>
	''' GCOption10, 11 and 12 act as one exclusive group for the credit account list. Checking one
	''' clears the other two and reloads the list. Unchecking does nothing.
	''' </summary>
	Private Sub GCOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCOption10.Click
		
		If CBool(eventSender.Checked) Then
			GCOption11.Checked = False
			GCOption12.Checked = False
			GCCarica_ContiCredito()
		End If
		
	End Sub
	Private Sub GCOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCOption11.Click
		
		If CBool(eventSender.Checked) Then
			GCOption10.Checked = False
			GCOption12.Checked = False
			GCCarica_ContiCredito()
		End If
		
	End Sub
	Private Sub GCOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCOption12.Click
		
		If CBool(eventSender.Checked) Then
			GCOption10.Checked = False
			GCOption11.Checked = False
			GCCarica_ContiCredito()
		End If
		
	End Sub
	''' <summary>
	''' Same pattern as GCOption10 to 12, but for the debit account list.
	''' </summary>
	Private Sub GCOption13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCOption13.Click
		
		If CBool(eventSender.Checked) Then
			GCOption14.Checked = False
			GCOption15.Checked = False
			GCCarica_ContiDebito()
		End If
		
	End Sub
	Private Sub GCOption14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCOption14.Click
		
		If CBool(eventSender.Checked) Then
			GCOption13.Checked = False
			GCOption15.Checked = False
			GCCarica_ContiDebito()
		End If
		
	End Sub
	Private Sub GCOption15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCOption15.Click
		
		If CBool(eventSender.Checked) Then
			GCOption13.Checked = False
			GCOption14.Checked = False
			GCCarica_ContiDebito()
		End If
		
	End Sub
	''' <summary>
	''' On entry, recomputes the euro amount from the currency amount with Cambio, using the chosen
	''' currency and the date field. A checked GCCheck3 keeps whatever euro value was typed. The
	''' text is then fully selected so typing overwrites it.
	''' </summary>
	Private Sub GCV_Euro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCV_Euro.Enter
		If IsNumeric(GCV_Valuta.Text) Then
			If GCCheck3.CheckState <> System.Windows.Forms.CheckState.Checked Then
				GCV_Euro.Text = Cambio((GCDC_Valuta.Text), CDbl(GCV_Valuta.Text), IGCddate.Text)
			End If
		End If
		
		With GCV_Euro
			.Select(0, Len(.Text))
		End With
		
	End Sub
	Private Sub GCV_Euro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GCV_Euro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(GCV_Euro.Text) Then
				Dim Testo As String = GCV_Euro.Text
				Call ControllaVirgola(Testo)
				' FormatNumber keeps two decimals; for example 1234.5 becomes 1234.50, with the
				' current culture's separators.
				GCV_Euro.Text = FormatNumber(Testo, 2)
				' When PD_Val is 1001, the currency amount is forced to equal the euro amount.
				If PD_Val = 1001 Then
					GCV_Valuta.Text = GCV_Euro.Text
				End If
			End If
			' Focus moves to the second project combo even when the text is not numeric.
			GCDcProgetto1.Focus()
			Exit Sub
		End If
	End Sub
	Private Sub GCV_Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCV_Valuta.Enter
		
		With GCV_Valuta
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub GCV_Valuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GCV_Valuta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(GCV_Valuta.Text) Then
				Dim Testo As String = GCV_Valuta.Text
				Call ControllaVirgola(Testo)
				GCV_Valuta.Text = FormatNumber(Testo, 2)
			End If
			GCV_Euro.Focus()
		End If
	End Sub
	''' <summary>
	''' A committed project selection reloads the debit accounts and shows the admin site only when
	''' UsaSedeAmm is true. Project 10000001 keeps the current site and gets a white site field. Any
	''' other project takes its site from Sede_progetto and gets a tinted field.
	''' </summary>
	Private Sub GCDcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDcProgetto.SelectionChangeCommitted
		If Not (GCDcProgetto.SelectedValue Is Nothing) Then
			PD_ProgR = GCDcProgetto.SelectedValue
			GCDcProgetto.Text = GCDcProgetto.GetItemText(GCDcProgetto.SelectedItem)
			GCCarica_ContiDebito()
			Me.Cursor = System.Windows.Forms.Cursors.Default
			If UsaSedeAmm() Then
				GCDcSedeAmm.Visible = True
			Else
				GCDcSedeAmm.Visible = False
			End If
			If PD_ProgR = 10000001 Then
				GCDcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				sql = StringaDcValute
				Call CaricaValoriControlli.CaricaCB(GCDC_Valuta, sql, "descrizione", "id")
			Else
				PD_SedeCom = Sede_progetto(PD_ProgR)
				GCDcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				sql = StringaDcValute
				Call CaricaValoriControlli.CaricaCB(GCDC_Valuta, sql, "descrizione", "id")
			End If
			' Unset sites and currency fall back to the global site and that site's currency
			' before the combo texts are refreshed.
			If IsNothing.IsNt((PD_SedeAmm)) Then
				PD_SedeAmm = Id_SedeGlobale
			End If
			If IsNothing.IsNt((PD_SedeCom)) Then
				PD_SedeCom = Id_SedeGlobale
			End If
			
			If IsNothing.IsNt((PD_Val)) Then
				PD_Val = F_IdValutaSede(Id_SedeGlobale)
			End If
			GCDC_Valuta.Text = (CaricaValore("valute", "descrizione", "id", PD_Val))
			GCDcProgetto.Text = (CaricaValore("progetti", "titolobreve", "id", PD_ProgR))
			GCDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			GCDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			GCDcSede.Focus()
		End If
	End Sub
	''' <summary>
	''' The project can only be entered after a valid date. ControllaDate checks that date against
	''' the current project and global site. On failure it shows S_WrongDate and sends focus back to
	''' the date.
	''' </summary>
	Private Sub GCDcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcProgetto.Enter
		
		If Not IsDate(IGCddate.Text) Then
			IGCddate.Focus()
			Exit Sub
		End If
		
		On Error Resume Next
		
		' Both variables are parsed from the same text, because ControllaDate takes a Date and a
		' DateTime.
		Dim DataRif As Date = IGCddate.Text
		Dim DataRif1 As DateTime = IGCddate.Text
		
		If Not ControllaDate(DataRif, DataRif1, PD_ProgR, Id_SedeGlobale) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			IGCddate.Focus()
			Exit Sub
		End If
		
		GCDcProgetto.Select(0, Len(GCDcProgetto.Text))
		
	End Sub
	Private Sub GCDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDcProgetto.KeyPress
		
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			' An unset project swallows the key and leaves focus on the project combo.
			If IsNothing.IsNt((PD_ProgR)) Then
				Exit Sub
			End If
			On Error Resume Next
			
			GCCarica_ContiDebito()
			GCDcSede.Focus()
			
		End If
	End Sub
	''' <summary>
	''' F8 without Shift lists open projects whose title contains the typed text. F9 without Shift
	''' lists every project, closed ones included. Both fill the two project combos with the same
	''' list, then restore the title of the current PD_ProgR.
	''' </summary>
	Private Sub GCDcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GCDcProgetto.KeyUp
		
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " titolobreve like '%" & Controlla_Likestringa((GCDcProgetto.Text)) & "%' "
			sql = sql & vbNewLine & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			Call CaricaValoriControlli.CaricaCB(GCDcProgetto, sql, "TitoloBreve", "id")
			Call CaricaValoriControlli.CaricaCB(GCDcProgetto1, sql, "TitoloBreve", "id")
			On Error Resume Next
			GCDcProgetto.Text = (CaricaValore("progetti", "titolobreve", "id", PD_ProgR))
			
			With GCDcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbNewLine & "    order by titolobreve"
			Call CaricaValoriControlli.CaricaCB(GCDcProgetto, sql, "TitoloBreve", "id")
			Call CaricaValoriControlli.CaricaCB(GCDcProgetto1, sql, "TitoloBreve", "id")
			On Error Resume Next
			
			On Error Resume Next
			GCDcProgetto.Text = (CaricaValore("progetti", "titolobreve", "id", PD_ProgR))
			
			With GCDcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
	End Sub
	''' <summary>
	''' Sets the sites on leaving the project. Ids above 10000001 take the project's own site. Id
	''' 10000001 keeps its site or falls back to the global one. Lower ids leave PD_SedeCom
	''' unchanged.
	''' </summary>
	Private Sub GCDcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcProgetto.Leave
		If Not IsNothing.IsNt((PD_ProgR)) Then
			If PD_ProgR > 10000001 Then
				PD_SedeCom = Sede_progetto(PD_ProgR)
			Else
				If PD_ProgR = 10000001 Then
					If IsNothing.IsNt((PD_SedeCom)) Then
						PD_SedeCom = Id_SedeGlobale
					End If
				End If
			End If
			If IsNothing.IsNt((PD_SedeAmm)) Then
				PD_SedeAmm = Id_SedeGlobale
			End If
			GCDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			GCDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			GCDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If Not IsNothing.IsNt((PD_Val)) Then
				GCDC_Valuta.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
			End If
			On Error Resume Next
			GCDcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
		' This routing runs even when no project is set. Project 10000001 goes to the site field.
		' Other projects go to the admin site when it is visible, otherwise to the debit account.
		If PD_ProgR = 10000001 Then
			GCDcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			GCDcSede.Focus()
			Exit Sub
		Else
			GCDcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
		End If
		If GCDcSedeAmm.Visible Then
			GCDcSedeAmm.Focus()
		Else
			GCDCDebito.Focus()
		End If
	End Sub
	Private Sub GCDcDebito_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDCDebito.Enter
		With GCDCDebito
			.Select(0, Len(GCDCDebito.Text))
		End With
	End Sub
	''' <summary>
	''' Only a committed selection sets PD_ContoD; the Leave handler below depends on it.
	''' </summary>
	Private Sub GCDcDebito_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles GCDCDebito.SelectionChangeCommitted
		If Not (GCDCDebito.SelectedValue Is Nothing) Then
			PD_ContoD = GCDCDebito.SelectedValue
			GCDCDebito.Text = GCDCDebito.GetItemText(GCDCDebito.SelectedItem)
			GCDescrizione.Focus()
		End If
	End Sub
	Private Sub GCDcDebito_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GCDCDebito.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			' Without a debit account the key is swallowed and focus stays on the combo.
			If IsNothing.IsNt((PD_ContoD)) Then
				Exit Sub
			End If
			GCDescrizione.Focus()
		End If
	End Sub
	''' <summary>
	''' Works like the credit Leave handler, but for the debit side. When IdContoLeggi says no
	''' contact is needed, the contact is cleared and focus jumps to the description.
	''' </summary>
	Private Sub GCDCDebito_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDCDebito.Leave
		If IsNothing.IsNt((PD_ContoD)) Then
			GCDcContatto2.Focus()
			Exit Sub
		End If
		If Not IsNothing.IsNt((PD_ContoD)) Then
			
			Variabile_passaggio = PD_ContoD
			Variabile_passaggio1 = Conto_Collegato(PD_ContoD)
			
			If ValutaIdeale.F_UsaBadge(PD_ContoD) Then
				GCDcContatto2.Enabled = True
				GCDcContatto2.Focus()
				Exit Sub
			Else
				If Not Funzioni_leggi_conto_fornitori.IdContoLeggi(PD_ContoD, Conto_Collegato(PD_ContoD)) Then
					PD_ContattoD = 0
					GCDescrizione.Enabled = True
					GCDcContatto2.Text = ""
					GCDescrizione.Focus()
					Exit Sub
				Else
					GCDcContatto2.Enabled = True
					GCDcContatto2.Focus()
				End If
			End If
		End If
		If Not IsNothing.IsNt((PD_ContoD)) Then
			If ValutaIdeale.F_UsaBadge(PD_ContoD) Then
				GCDcContatto2.Focus()
			End If
		End If
		
	End Sub
End Class
