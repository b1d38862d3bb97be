' Event handlers for a keyboard-driven entry form. Enter or Tab in each field stores its value in
' a shared PD_ variable and moves focus on: description, then invoice number, then invoice date,
' and separately reference number, then NrPr, then currency, then the two amount fields. Leaving
' the invoice number checks the partitadoppia table for the same contact and number. The
' debit-account and contact combos are filled from SQL built into the shared sql string. Picking a
' contact writes PD_ContattoD and may replace PD_ContoD, which the account-dependent queries then
' read.
#Region "Imports"

Imports ADODB

#End Region

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Key code 13 is Enter and 9 is Tab. Marking the key handled keeps it out of the text box. The
	''' reference field is enabled and focus moves on only when IsNt is false for the stored
	''' description.
	''' </summary>
	Private Sub ICPDescription_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ICPDescription.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			PD_Descrizione = ICPDescription.Text
			If IsNt(PD_Descrizione) Then
			Else
				ICPRef_Nr.Enabled = True
				ICPNumeroFattura.Focus()
			End If
		End If
	End Sub

    Private Sub ICPDescription_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDescription.Leave
		' Copies the text into PD_Descrizione only when it is non-empty and IsNt is false, so
		' leaving an empty box keeps the earlier description.
		If Not IsNt(ICPDescription.Text) And ICPDescription.Text <> "" Then
			PD_Descrizione = ICPDescription.Text
		End If
	End Sub

    Private Sub ICPDValuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ICPDValuta.SelectionChangeCommitted
        ' A commit with no item selected leaves PD_Val and the amount fields untouched.
        If ICPDValuta.SelectedValue Is Nothing Then
            Exit Sub
        End If
        PD_Val = ICPDValuta.SelectedValue
        ICPDValuta.Text = ICPDValuta.GetItemText(ICPDValuta.SelectedItem)
        ' If IsNt is false for the chosen currency, blank amount boxes get 0 and both amounts are
        ' enabled with focus on ICPAccount. Otherwise focus returns to the currency combo.
        If Not IsNt(PD_Val) Then
            If IsNt(ICPAccount.Text) Then
                ICPAccount.Text = 0
            End If
            If IsNt(ICPAccountE.Text) Then
                ICPAccountE.Text = 0
            End If

            ICPAccount.Enabled = True
            ICPAccountE.Enabled = True
            ICPAccount.Focus()
        Else
            ICPDValuta.Focus()
        End If
    End Sub
    Private Sub ICPDValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDValuta.Enter
        ' Errors from selecting the combo text are ignored so entering the field can never fail.
        On Error Resume Next
        With ICPDValuta
            ICPDValuta.Select(0, Len(ICPDValuta.Text))
        End With
    End Sub
	''' <summary>
	''' Repeats the commit logic for Enter or Tab, but tests the PD_Val already stored rather than
	''' the combo's current selection. Typing without committing an item therefore uses the previous
	''' currency.
	''' </summary>
	Private Sub ICPDValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ICPDValuta.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNt(PD_Val) Then
				If IsNt(ICPAccount.Text) Then
					ICPAccount.Text = 0
				End If
				If IsNt(ICPAccountE.Text) Then
					ICPAccountE.Text = 0
				End If

				ICPAccount.Enabled = True
				ICPAccountE.Enabled = True
				ICPAccount.Focus()
			Else
				ICPDValuta.Focus()
			End If
		End If
	End Sub

	''' <summary>
	''' Resets the shared ids, N_Badge and the visible fields for a new entry. The amounts start as
	''' "0,00", written with a comma decimal separator.
	''' </summary>
	Private Sub ICPPrepara_inserimento()
        ICPFrame1.Visible = True

		PD_Conto = 0
		PD_Contatto = 0
		N_Badge = ""

		ICPNumeroFattura.Text = ""
		ICPDataFattura.Text = ""
		ICPDescription.Text = ""
		ICPDcContatto.Text = ""
		ICPDValuta.Text = ""
		ICPDataFattura.Text = ""
		ICPNrPr.Text = ""
		ICPAccount.Enabled = True
		ICPAccountE.Enabled = True


		ICPAccountE.Text = "0,00"
		ICPAccount.Text = "0,00"

		ICPCheck3.CheckState = System.Windows.Forms.CheckState.Unchecked

	End Sub

	Private Sub ICPNumeroFattura_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ICPNumeroFattura.Enter
		With ICPNumeroFattura
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Enter or Tab moves focus to the invoice date, but the key is not marked handled. Handled is
	''' set only when the character code is 0.
	''' </summary>
	Private Sub ICPNumeroFattura_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ICPNumeroFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			ICPDataFattura.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Runs only when IsNt is false for both the invoice number and PD_Contatto. It looks for an
	''' existing row with the same contact and purchase invoice number.
	''' </summary>
	Private Sub ICPNumeroFattura_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ICPNumeroFattura.Leave
		If Not IsNt(ICPNumeroFattura.Text) And Not IsNt(PD_Contatto) Then
			TblInput = " select *"
			TblInput = TblInput & " FROM partitadoppia"
			TblInput = TblInput & " where"
			TblInput = TblInput & " idcontatto = " & PD_Contatto
			TblInput = TblInput & " and"
			' Single quotes are doubled, so an invoice number like A'1 becomes 'A''1' inside the
			' literal.
			TblInput = TblInput & " numerofatturaacquisto = '" & Replace(ICPNumeroFattura.Text, "'", "''") & "'"
			' rrcd0 is closed on every branch below. That matters because an ADO recordset that is
			' still open cannot be opened again on the next Leave.
			rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If Not rrcd0.EOF Then
				' All five language strings are set before S_Ask is called for the message text.
				ITA = "E' già stata registrata una fattura con lo stesso numero" & Chr(13) & Chr(10) & "Vuoi registrare ugualmente ?"
				ENG = "Invoice number already exists, double it?"
				ESP = "Ya existe el número de la factura, el doble que?"
				POR = "Número da fatura já existe, duplicá-la?"
				FRA = "Numéro de facture existe déjà, le doubler?"

				' Yes accepts the duplicate and moves to the date. No selects the whole number so
				' the user can retype it.
				If MsgBox(S_Ask(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
					rrcd0.Close()
					ICPDataFattura.Focus()
				Else
					rrcd0.Close()
					With ICPNumeroFattura
						.Select(0, Len(.Text))
					End With
				End If
			Else
				rrcd0.Close()
			End If
		End If
	End Sub
	''' <summary>
	''' Enter or Tab is swallowed and focus moves to NrPr.
	''' </summary>
	Private Sub ICPRef_Nr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ICPRef_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ICPNrPr.Focus()
		End If
	End Sub

	''' <summary>
	''' Enter or Tab enables the currency combo, which stays disabled until this point, and focuses
	''' it.
	''' </summary>
	Private Sub ICPNrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ICPNrPr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ICPDValuta.Enabled = True
			ICPDValuta.Focus()
		End If
	End Sub

	Private Sub ICPNrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ICPNrPr.Enter
		With ICPNrPr
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Builds the debit-account query according to which option button is checked. Every branch
	''' drops accounts whose ContoReport ends in ".0", so "12.0" is excluded and "12.1" is kept.
	''' </summary>
	Private Sub GCCarica_ContiDebito()
		' Option 13, like the fallback branch, lists project 10000001 plus PD_ProgR when IsNt is
		' false for it. Labels are name first.
		If GCOption13.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If IsNt(PD_ProgR) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		ElseIf GCOption15.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(PD_ProgR) = True Then
				sql = sql & vbCrLf & " 10000001"
			Else
				' PD_ProgR is appended directly after "idprogetto =", with no line break. For
				' example, 7 gives "idprogetto =  7".
				sql = sql & PD_ProgR
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		ElseIf GCOption14.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(PD_ProgR) = True Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & PD_ProgR
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		Else
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If IsNt(PD_ProgR) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		CaricaCB(GCDCDebito, sql, "NomeConto", "idconto")
		' Only errors raised after the list is loaded are ignored, for example in CaricaValore.
		' Errors from CaricaCB above still surface.
		On Error Resume Next
		' Shows the label of the account already held in PD_ContoD after the list is reloaded.
		If Not IsNt(PD_ContoD) Then
			GCDCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD)
		End If
	End Sub


    Private Sub GCDcContatto2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles GCDcContatto2.KeyUp
        ' KeyEventArgs.Shift is a Boolean, so comparing it with 0 means Shift is not held. Delete
        ' clears the chosen contact and jumps to the debit account.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            PD_ContattoD = 0
            GCDcContatto2.Text = ""
            GCDCDebito.Focus()
        End If
        ' F8 reloads the list with contacts whose name, badge or combined "name badge" contains
        ' the typed text. The text is passed through Controlla_Likestringa before being placed
        ' between % wildcards.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(GCDcContatto2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(GCDcContatto2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(GCDcContatto2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            On Error Resume Next
            CaricaCB(GCDcContatto2, sql, "nomesocietà", "idcontatto")
            If Not IsNt(PD_ContattoD) Then
                GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
            End If
        End If
        ' F9 reloads every contact with no filter, then restores the label of the current
        ' PD_ContattoD.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            On Error Resume Next
            CaricaCB(GCDcContatto2, sql, "nomesocietà", "idcontatto")
            If Not IsNt(PD_ContattoD) Then
                GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
            End If
        End If
    End Sub

    Private Sub GCDcContatto2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles GCDcContatto2.SelectionChangeCommitted
        Dim Usac2 As Boolean
        Dim Usa1 As Boolean
        Dim Usac1 As Boolean
        Dim Usa2 As Boolean
        If GCDcContatto2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' From here on every error in the handler is skipped, including failed lookups and
        ' recordset calls.
        On Error Resume Next
        PD_ContattoD = GCDcContatto2.SelectedValue
        GCDcContatto2.Text = GCDcContatto2.GetItemText(GCDcContatto2.SelectedItem)
        If Not IsNt(PD_ContattoD) Then
            ' When F_UsaBadge is true for the current account, the contact only supplies PD_BadgeD
            ' through F_Badge. PD_ContoD is kept, its label is redisplayed and the handler exits
            ' early.
            Usac2 = F_UsaBadge(PD_ContoD)
            If Usac2 = True Then
                PD_BadgeD = ""
                If Not IsNt(PD_ContattoD) Then
                    Id_Badge = PD_ContattoD
                    PD_BadgeD = F_Badge(Id_Badge)
                End If
                GCDCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD)
                GCDescrizione.Focus()

                On Error Resume Next
                Exit Sub
            End If
        End If
        If Not IsNt(PD_ContattoD) Then
            ' Otherwise the contact's tipoanagrafica row supplies IDConto, which overwrites
            ' PD_ContoD. A contact with no matching row leaves the account unchanged.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & PD_ContattoD
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd21.EOF Then
                PD_ContoD = rrcd21!idconto
                rrcd21.Close()
                If Not IsNt(PD_ContoD) Then
                    GCDCDebito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD)
                End If
                GCDescrizione.Focus()
            Else
                rrcd21.Close()
            End If
        Else
            ' Reached when IsNt is true for the selected value. The contact and badge are cleared
            ' only if the account uses neither badges nor contacts according to F_UsaBadge and
            ' F_UsaContatto.
            Close_rrcd()
            On Error Resume Next
            Usac2 = F_UsaBadge(PD_ContoD)
            Usa1 = Not Usac2
            Usac1 = F_UsaContatto(PD_ContoD)
            Usa2 = Not Usac1

            If Usa1 = True And Usa2 = True Then
                PD_ContattoD = 0
                GCDcContatto2.Text = ""
                PD_BadgeD = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Nothing is loaded when IsNt is true for PD_ContoD. In that case the existing text is just
    ''' selected.
    ''' </summary>
    Private Sub GCDcContatto2_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GCDcContatto2.Enter
        Dim Usac2 As Boolean

        If Not IsNt(PD_ContoD) Then
            Usac2 = F_UsaBadge(PD_ContoD)
            If Usac2 = True Then
                ' Badge accounts list only contacts whose Chiuso is not 1.
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti WHERE NOT Chiuso = 1"

                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(GCDcContatto2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(PD_ContattoD) Then
                    GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
                End If
                ' A stored badge overrides the label set from the id, because it is looked up by
                ' badge after the id lookup.
                If Not IsNt(PD_BadgeD) Then
                    GCDcContatto2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", PD_BadgeD)
                End If
                With GCDcContatto2
                    .Select(0, Len(GCDcContatto2.Text))
                End With
                Exit Sub
            End If

            If Not IsNt(PD_ContoD) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti"
                ' F_IdTipo's result is appended immediately after "FROM contatti" with no
                ' separator, so it must carry its own leading space and any WHERE clause.
                sql = sql & F_IdTipo(PD_ContoD)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(GCDcContatto2, sql, "NomeSocietà", "IdContatto")
                If Not IsNt(PD_ContattoD) Then
                    GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
                End If

            Else
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti WHERE NOT Chiuso = 1"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(GCDcContatto2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(PD_ContattoD) Then
                    GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
                End If
            End If
        End If
        ' Selects the whole label so typing replaces it.
        With GCDcContatto2
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
