' Event handlers for a funds-transfer entry form. They validate and format each field, fill combo
' lists from SQL, and move focus along a fixed keyboard chain: project, commercial site,
' administrative site (only when UsaSedeAmm is true), description, currency, amount or gross
' amount, exchange rate, then charges. The choices are kept in form-level variables (PD_ProgR,
' PD_SedeCom, PD_SedeAmm, PD_Val, PD_ContoBanca), which combo commits write and later handlers
' read, so the entry order matters. Lists are loaded through CaricaCB or CaricaCB2, and display
' texts come from CaricaValore lookups by id.
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	Private Sub TRPAmountInCurr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPAmountInCurr.Enter
		With TRPAmountInCurr
			' Selecting all text on entry lets typing replace the old value instead of appending
			' to it.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub TRPAmountInCurr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPAmountInCurr.KeyPress
		' 13 is Enter and 9 is Tab; both confirm the field and are swallowed so the control does
		' not act on them.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNt(TRPAmountInCurr.Text) Then
				' The text goes through the shared ImportoConVirgola and ControllaVirgola before
				' it is formatted to two decimals.
				ImportoConVirgola = TRPAmountInCurr.Text
				ControllaVirgola(ImportoConVirgola)
				TRPAmountInCurr.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				' An empty amount becomes zero, shown with two decimals.
				TRPAmountInCurr.Text = FormatNumber(0, 2)
			End If
			TRPExcRate.Focus()
		End If
	End Sub
	
	
	Private Sub TRPAmountInCurr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPAmountInCurr.Leave
		' Leaving by mouse gets the same treatment: any non-numeric text, including empty text, is
		' replaced by a formatted zero.
		If IsNumeric(TRPAmountInCurr.Text) Then
			TRPAmountInCurr.Text = FormatNumber(TRPAmountInCurr.Text, 2)
		Else
			TRPAmountInCurr.Text = FormatNumber(0, 2)
		End If
	End Sub
	
	Private Sub TRPPDCProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles TRPDcProgetto.SelectionChangeCommitted
		If TRPDcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		End If
		' Stores the project id for the handlers that run later; the site, currency and focus
		' logic below all read PD_ProgR.
		PD_ProgR = TRPDcProgetto.SelectedValue
		TRPDcProgetto.Text = TRPDcProgetto.GetItemText(TRPDcProgetto.SelectedItem)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		If IsNt(PD_ProgR) Then
			Exit Sub
		End If
		' CDate assumes the date field is valid, which the Enter handler of this combo requires
		' before the user gets here. If the date check fails, focus goes back to the date.
		If Not ControllaDate(CDate(TRPIddate.Text), CDate(TRPIddate.Text), PD_ProgR, Id_SedeGlobale) Then
			MsgBox(S_WrongDate,  MsgBoxStyle.Critical)
			TRPIddate.Focus()
			Exit Sub
		End If
		
		If Not IsNt(PD_ProgR) Then
			' From here on, runtime errors in the lookups are skipped and execution resumes at the
			' next statement, so a failed lookup leaves the earlier value in place.
			On Error Resume Next
			' Only project ids above 10000001 take their commercial site from Sede_progetto; for
			' other ids the current PD_SedeCom is kept and the user picks the site.
			If PD_ProgR > 10000001 Then
				PD_SedeCom = Sede_progetto(PD_ProgR)
			End If
			TRPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			
			
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			' The currency list depends on the project's site, so it is reloaded and its text
			' cleared on every project change.
			sql = StringaCaricaValute(Sede_progetto(PD_ProgR))
			CaricaCB(TRPDCValute, sql, "descrizione", "id")
			TRPDCValute.Text = ""
			' With no currency chosen yet, PD_Val defaults to id 1001.
			If IsNt(PD_Val) Then
				PD_Val = 1001
			End If
			If Not IsNt(PD_Val) Then
				TRPDCValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
			End If
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' Projects above the threshold already fixed the site, so the site combo is skipped;
		' UsaSedeAmm decides whether the administrative site is visited.
		If PD_ProgR > 10000001 Then
			If UsaSedeAmm() Then
				TRPDCSedeAmm.Focus()
			Else
				TRPDescrizione.Focus()
			End If
		Else
			TRPComboSede.Focus()
		End If
	End Sub
	
	Private Sub TRPPDCProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TRPDcProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier flags sit above the low 16 bits of KeyData, so dividing by &H10000 leaves 0
		' only when no modifier is held. For example, Ctrl+F8 gives &H20077, which becomes 2 and
		' is ignored.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			
			' F8 lists open projects (chiuso 0 or null) whose short title contains the typed text;
			' that text goes through Controlla_Likestringa before it is placed in the LIKE
			' pattern.
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(TRPDcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			CaricaCB(TRPDcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			' After the reload, the displayed text is set back to the title of the stored project,
			' so the list change does not lose the current choice.
			TRPDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With TRPDcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		' F9 lists every project, closed ones included, with no text filter.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(TRPDcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			TRPDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With TRPDcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		
	End Sub
	
	Private Sub TRPPDCProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPDcProgetto.Enter
		' A valid date is required first because the project check below converts it with CDate.
		If Not IsDate(TRPIddate.Text) Then
			TRPIddate.Focus()
			Exit Sub
		End If
		' On the first entry PD_ProgR may still be empty; the same date check then runs without a
		' project.
		If Not ControllaDate(CDate(TRPIddate.Text), CDate(TRPIddate.Text), PD_ProgR, Id_SedeGlobale) Then
			MsgBox(S_WrongDate,  MsgBoxStyle.Critical)
			TRPIddate.Focus()
			Exit Sub
		End If
		With TRPDcProgetto
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub TRPPDCProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPDcProgetto.KeyPress
		
		' Enter or Tab without a new selection recomputes the site and currencies from the stored
		' project. Unlike the commit handler, this path sets PD_SedeCom for any id and does not
		' default PD_Val.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_ProgR) Then
				Exit Sub
			End If
			If Not IsNt(PD_ProgR) Then
				PD_SedeCom = Sede_progetto(PD_ProgR)
				TRPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
				
				Me.Cursor = System.Windows.Forms.Cursors.AppStarting
				sql = StringaCaricaValute(PD_SedeCom)
				CaricaCB(TRPDCValute, sql, "descrizione", "id")
				Me.Cursor = System.Windows.Forms.Cursors.Default
				If Not IsNt(PD_Val) Then
					TRPDCValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
				End If
				If PD_ProgR > 10000001 Then
					If UsaSedeAmm() Then
						TRPDCSedeAmm.Focus()
					Else
						TRPDescrizione.Focus()
					End If
				Else
					TRPComboSede.Focus()
				End If
			End If
		Else
			
		End If
	End Sub
	
	Private Sub TRPPDCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles TRPDCBanca1.SelectionChangeCommitted
		If TRPDCBanca1.SelectedValue Is Nothing Then
			Exit Sub
		End If
		PD_ContoBanca = TRPDCBanca1.SelectedValue
		TRPDCBanca1.Text = TRPDCBanca1.GetItemText(TRPDCBanca1.SelectedItem)
		' If no transfer charges are entered, the charges combo is skipped and focus goes to the
		' partner.
		If IsNt(TRPTransfercharges.Text) Then
			DCCPartner.Enabled = True
			DCCPartner.Focus()
		Else
			TRPDcSpese.Enabled = True
			TRPDcSpese.Focus()
		End If
	End Sub
	
	Private Sub TRPPDCBanca1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPDCBanca1.Enter
		' The account list is reloaded on every entry.
		TRPCarica_Conti()
		
		With TRPDCBanca1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub TRPDCSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPDcSpese.Enter
		' When both charge fields are empty there is nothing to classify, so focus jumps straight
		' to TRPCommand1.
		If IsNt(TRPTransfersChargeVal.Text) And IsNt(TRPTransfercharges.Text) Then
			TRPCommand1.Enabled = True
			TRPCommand1.Focus()
		Else
			TRPCaricaDcBitemSpese()
			With TRPDcSpese
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	
	Private Sub TRPDCBanca1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TRPDCBanca1.KeyUp
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		' Delete clears both the stored account id and the shown text.
		If KeyCode = Keys.Delete And Shift = 0 Then
			
			PD_ContoBanca = 0
			TRPDCBanca1.Text = ""
		End If
		If KeyCode = Keys.F7 And Shift = 0 Then
			
			
			'FUNZIONE QUI
			sql = StringaBancaLoco(PD_SedeCom, 0)
			
			CaricaCB(TRPDCBanca1, sql, "NomeConto", "idconto")
			On Error Resume Next
			If Not IsNt(PD_ContoBanca) Then
				TRPDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
			End If
		End If
        If KeyCode = Keys.F8 And Shift = 0 Then


            sql = "select "
            sql = sql & vbCrLf & " conti.IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            ' F8 searches accounts with IdMastro 3 whose group code starts with "C.IV.", matching
            ' the typed text against the name, the report code or the two joined together.
            sql = sql & vbCrLf & " IdMastro = 3 and IdGruppi like '" & Controlla_Likestringa("C.IV.") & "%' "

            sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(TRPDCBanca1.Text) & "%' "
            sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(TRPDCBanca1.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(TRPDCBanca1.Text) & "%') "
            sql = sql & vbCrLf & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"

            CaricaCB2(TRPDCBanca1, sql, "nomeconto", "idconto")
            On Error Resume Next
            If Not IsNt(PD_ContoBanca) Then
                TRPDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
            End If
        End If

        ' F9 loads the list given by StringaBancaHq(1).
        If KeyCode = Keys.F9 And Shift = 0 Then


            sql = "select "
            sql = sql & vbCrLf & " conti.IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "( "
            sql = sql & vbCrLf & StringaFinCashItalia
            If Not IsNt(F_ContoInvii()) Then
                sql = sql & " or conti.idconto = " & F_ContoInvii()
            End If
            sql = sql & ")  "
            sql = sql & vbCrLf & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "

            ' This assignment sets the query that CaricaCB runs next.
            sql = StringaBancaHq(1)
            CaricaCB(TRPDCBanca1, sql, "NomeConto", "idconto")
            On Error Resume Next
            If Not IsNt(PD_ContoBanca) Then
                TRPDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
            End If
        End If

    End Sub

    Private Sub TRPPDCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPDCBanca1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			' Same routing as a committed selection: charges first if any are entered, otherwise
			' the partner.
			If IsNt(TRPTransfercharges.Text) Then
				DCCPartner.Enabled = True
				DCCPartner.Focus()
			Else
				TRPDcSpese.Enabled = True
				TRPDcSpese.Focus()
			End If
		End If
	End Sub
	
	Private Sub TRPComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles TRPComboSede.SelectionChangeCommitted
		If TRPComboSede.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		PD_SedeCom = TRPComboSede.SelectedValue
		TRPComboSede.Text = TRPComboSede.GetItemText(TRPComboSede.SelectedItem)
		' The administrative site defaults to the global site when it is unset, so the
		' administrative field always shows a value once reached.
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			TRPDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		If UsaSedeAmm() Then
			TRPDCSedeAmm.Focus()
		Else
			TRPDescrizione.Focus()
		End If
		
	End Sub
	
	Private Sub TRPComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPComboSede.Enter
		' For large project ids the site is forced from the project every time this field is
		' entered, overwriting any manual choice.
		If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
			TRPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				TRPDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
		End If
		
		
		With TRPComboSede
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub TRPComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				TRPDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			' Focus moves on only when a commercial site is set; otherwise the user stays here.
			If Not IsNt(PD_SedeCom) Then
				TRPDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
				If UsaSedeAmm() Then
					TRPDCSedeAmm.Focus()
				Else
					TRPDescrizione.Focus()
				End If
			End If
		End If
	End Sub
	
	Private Sub TRPDCSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles TRPDCSedeAmm.SelectionChangeCommitted
		If TRPDCSedeAmm.SelectedValue Is Nothing Then
			Exit Sub
		End If
		PD_SedeAmm = TRPDCSedeAmm.SelectedValue
		TRPDCSedeAmm.Text = TRPDCSedeAmm.GetItemText(TRPDCSedeAmm.SelectedItem)
		If Not IsNt(PD_SedeAmm) Then
			TRPDescrizione.Focus()
		End If
	End Sub
	
	Private Sub TRPDCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPDCSedeAmm.Enter
		' Without a project there is no administrative site to choose, so focus jumps to the bank
		' account.
		If IsNt(PD_ProgR) Then
			TRPDCBanca1.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			TRPDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		TRPDCSedeAmm.Select(0, Len(TRPDCSedeAmm.Text))
	End Sub
	
	Private Sub TRPDCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPDCSedeAmm.KeyPress
		' Every key is swallowed, so the combo can only change through list selection; Enter and
		' Tab just advance.
		e.Handled = True
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNt(PD_SedeAmm) Then
				TRPDescrizione.Focus()
			End If
		End If
	End Sub
	
	Private Sub TRPDCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles TRPDCValute.SelectionChangeCommitted
		If TRPDCValute.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		PD_Val = TRPDCValute.SelectedValue
		TRPDCValute.Text = TRPDCValute.GetItemText(TRPDCValute.SelectedItem)
		' Currency 1001 posts to the F_ContoInvii account and goes to the gross amount field. Any
		' other currency uses F_ContoTransfers and asks for the amount in that currency.
		If PD_Val = 1001 Then
			TRC_ContoTransfers = F_ContoInvii
			TRPGrossTransferred.Focus()
		Else
			TRC_ContoTransfers = F_ContoTransfers
			TRPAmountInCurr.Focus()
		End If
		
	End Sub
	
	Private Sub TRPDCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPDCValute.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			' Only focus is routed here; TRC_ContoTransfers changes only on a committed selection.
			If PD_Val = 1001 Then
				TRPGrossTransferred.Focus()
			Else
				TRPAmountInCurr.Focus()
			End If
		End If
	End Sub
	
	Private Sub TRPDescrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPDescrizione.Enter
		If IsNt(TRPDescrizione.Text) Then
			' An empty description is prefilled with the default text, selected so it can be typed
			' over.
			TRPDescrizione.Text = "Invio fondi "
			With TRPDescrizione
				.Select(0, Len(.Text))
			End With
		Else
			With TRPDescrizione
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	Private Sub TRPDescrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPDescrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' An empty description blocks moving on to the currency.
			If Not IsNt(TRPDescrizione.Text) Then
				TRPDCValute.Enabled = True
				TRPDCValute.Focus()
				TRPDCValute.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub TRPExcRate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPExcRate.Enter
		If IsNt(TRPExcRate.Text) Then
			' An empty rate is prefilled from TRPCambioInv with four decimals.
			TRPExcRate.Text = FormatNumber(TRPCambioInv(), 4)
		End If
		
		With TRPExcRate
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub TRPExcRate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPExcRate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' Dots become commas, so "1.2345" becomes "1,2345" before focus moves to the charges.
			TRPExcRate.Text = Replace(TRPExcRate.Text, ".", ",")
			TRPTransfersChargeVal.Focus()
		End If
	End Sub
	
	Private Sub TRPGrossTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPGrossTransferred.Enter
		' Without a currency, focus is sent back to the currency combo, but the calculation below
		' still runs.
		If IsNt(PD_Val) Then
			TRPDCValute.Focus()
		End If
		
		' The value is recalculated each time this field is entered, so it reflects the latest
		' amount, rate and currency.
		TRPCalcola_ControValore()
		
		With TRPGrossTransferred
			.Select(0, Len(.Text))
		End With
	End Sub
	
End Class
