' Handles the focus, key and selection events of the pay-slip form's lookup combos: project,
' state, competence office, administrative office, currency and creditor. The handlers share
' module-level ids (C_ProgettoRendiconto, C_Stato, C_SedeCompetenza, C_SedeAmm, C_Valuta, C_Conto,
' C_Creditore), keep each combo's text in step with its id through CaricaValore, and write the ids
' into this workstation's TempLggBusta table through cn.Execute. Control moves forward by explicit
' Focus calls. State leads to the administrative office or currency for projects above 10000001,
' and to the competence-office combo otherwise. The creditor combo reloads its list on F8
' (filtered by the typed text) or F9 (all contacts), and is skipped when CheckFC is not checked.
Partial Class BustePagaHQCorr
	Inherits System.Windows.Forms.Form
	
	

    Private Sub BPNDcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDcProgetto.Leave

        ' A failing lookup or update stops the remaining steps and the error is shown to the user.
        On Error GoTo ErrHandler
        ' Currency falls back to id 1001 when unset; DcStati_Leave applies the same default.
        If IsNothing.IsNt(C_Valuta) Then C_Valuta = 1001

        If IsNothing.IsNt(C_SedeCompetenza) Then C_SedeCompetenza = Id_SedeGlobale

        ' Only project ids above 10000001 take their competence office from Sede_progetto; with
        ' 10000001 itself, DcStati_KeyPress sends focus to the competence-office combo so the user
        ' picks it.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            Me.Cursor = Cursors.WaitCursor
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ' An administrative office of 1 is replaced like an unset one; for example C_SedeAmm =
            ' 1 with CheckLoco checked becomes the project's competence office, while unchecked it
            ' becomes Id_SedeGlobale.
            If IsNothing.IsNt(C_SedeAmm) Or C_SedeAmm = 1 Then
                If Me.CheckLoco.Checked = True Then
                    C_SedeAmm = C_SedeCompetenza
                Else
                    C_SedeAmm = Id_SedeGlobale
                End If
            End If
            Me.Cursor = Cursors.Default
        End If

        ' The display texts are refreshed from the ids after any defaults above have been applied,
        ' so the combos show the values about to be written.
        Me.DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        Me.BPNDcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Me.BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        Me.BPNComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        Me.BPNDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

        ' This update has no WHERE clause, so every row of this workstation's TempLggBusta
        ' table takes the new project and office ids.
        cn.Execute("update TempLggBusta" & NomePc & " set IdProgettoRendiconto = " & C_ProgettoRendiconto & ", idsedeCompetenza = " & C_SedeCompetenza & ", idsedeAmm = " & C_SedeAmm)


        BPNCaricaDcBitem()

        ' The account text joins nomeconto and contoreport with a space, the same expression used
        ' wherever C_Conto is shown in this form.
        Me.BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        ' S_MancaProgettoBL runs only when F_CheckProgetto returns False; the handler then exits
        ' normally either way.
        If F_CheckProgetto() = False Then
            S_MancaProgettoBL()
        End If

        Exit Sub

ErrHandler:
        ' The cursor is reset here too, because an error after the wait cursor was set would skip
        ' the reset above.
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description)

    End Sub

    Private Sub DcStati_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcStati.Enter

        ' With CheckLoco checked, the state follows the competence office; otherwise it is forced
        ' to 1 and focus moves on at once, so the combo cannot be edited.
        If (Me.CheckLoco.Checked = True) Then

            ' A state of 1 counts as unset here as well, so a previous default is replaced by
            ' F_StatoSede's value for the office.
            If (IsNothing.IsNt(C_Stato) Or C_Stato = 1) Then
                C_Stato = F_StatoSede(C_SedeCompetenza)
            End If

        Else

            ' Any earlier state choice is overwritten while CheckLoco is unchecked.
            C_Stato = 1
            Me.DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

            ' Same routing as DcStati_SelectionChangemitted: projects above 10000001 go to the
            ' administrative office (or currency when UsaSedeAmm is False), others go to the
            ' competence-office combo.
            If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                If UsaSedeAmm() = True Then
                    Me.BPNField.Focus()
                Else
                    Me.BPNDcValuta.Focus()
                End If
            Else
                Me.BPNComboSede.Focus()
            End If

            cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
            Me.DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

            Exit Sub

        End If

        cn.Execute("update TempLggBusta" & NomePc & " set idStato = " & C_Stato)
        Me.DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        With Me.DcStati
            .Select(0, Len(.Text))
        End With

    End Sub
	
	Private Sub DcStati_SelectionChangemitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcStati.SelectionChangeCommitted

        ' SelectedValue is Nothing when the list has no bound value for the choice; the current id
        ' is then kept.
        If DcStati.SelectedValue Is Nothing Then Exit Sub

        ' Only the id and text change here; the state reaches the temp table when the combo is
        ' left, in DcStati_Leave.
        C_Stato = DcStati.SelectedValue
        DcStati.Text = DcStati.GetItemText(DcStati.SelectedItem)
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            If UsaSedeAmm() = True Then
                BPNField.Focus()
            Else
                BPNDcValuta.Focus()
            End If
        Else
            BPNComboSede.Focus()
        End If

    End Sub
	
	Private Sub DcStati_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcStati.KeyPress
		
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter (13) and Tab (9) are swallowed so the handler controls where focus goes.
		If KeyAscii = 13 Or KeyAscii = 9 Then

			e.Handled = True

            ' With no state chosen, the key is consumed and focus stays on the combo.
            If IsNothing.IsNt(C_Stato) = True Then
                Exit Sub
            End If

            Me.DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

            ' No project sends the user back to the project combo; project 10000001 goes to the
            ' competence office; any other project skips to the administrative office or currency.
            If (IsNothing.IsNt(C_ProgettoRendiconto)) = True Then
                Me.BPNDcProgetto.Focus()
            ElseIf Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto = 10000001 Then
                Me.BPNComboSede.Focus()
            Else
                If UsaSedeAmm() = True Then
                    Me.BPNField.Focus()
                Else
                    Me.BPNDcValuta.Focus()
                End If
            End If
		End If
	End Sub
	
	
	Private Sub DcStati_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcStati.Leave

        ' Any failing step is skipped, so a failed lookup still lets the update below run.
        On Error Resume Next
        If IsNothing.IsNt(C_Valuta) Then C_Valuta = 1001


        Me.DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        cn.Execute("update TempLggBusta" & NomePc & " set idstato = " & C_Stato)

    End Sub
	
	Private Sub BPNComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNComboSede.SelectionChangeCommitted
		
		If BPNComboSede.SelectedValue Is Nothing Then
		Exit Sub
		
		End If
		' The chosen id is kept in memory; BPNComboSede_Leave writes it to the temp table.
		C_SedeCompetenza = BPNComboSede.SelectedValue
		Me.BPNComboSede.Text = BPNComboSede.GetItemText(BPNComboSede.SelectedItem)
		
		
		' When no administrative office exists yet, this path defaults it to the global office,
		' while BPNComboSede_Leave defaults it to the competence office instead.
		If IsNothing.IsNt(C_SedeAmm) = True Then
			C_SedeAmm = Id_SedeGlobale
            Me.BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		
		' Choosing a competence office unlocks the detail frame and grid, as BPNComboSede_Enter
		' does for projects above 10000001.
		Me.BPNFrame2.Enabled = True
		Me.DGBustaPaga.Visible = True
		
		
		On Error Resume Next
		If UsaSedeAmm = True Then
			Me.BPNField.Focus()
		Else
			Me.BPNDcValuta.Focus()
		End If
		
		
	End Sub
	
	Private Sub BPNComboSede_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNComboSede.Leave

        ' With no competence office, nothing is written and the administrative office is left
        ' unset.
        If IsNothing.IsNt(C_SedeCompetenza) Then Exit Sub


        cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & C_SedeCompetenza)

        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeCompetenza
        End If
        cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & C_SedeAmm)

    End Sub
	
	Private Sub BPNComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNComboSede.Enter
		
		' Projects above 10000001 already have their office from BPNDcProgetto_Leave, so this
		' combo is passed over and focus moves on.
		If C_ProgettoRendiconto > 10000001 Then
			Me.BPNFrame2.Enabled = True
			Me.DGBustaPaga.Visible = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
			If IsNothing.IsNt(C_SedeAmm) = True Then
				C_SedeAmm = Id_SedeGlobale
			End If
            Me.BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			
			If UsaSedeAmm = True Then
				BPNField.Focus()
			Else
				BPNDcValuta.Focus()
			End If
			
		Else
			With Me.BPNComboSede
				.Select(0, Len(.Text))
			End With
		End If
		
	End Sub
	
	Private Sub BPNComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNComboSede.KeyPress
		
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter or Tab moves on only once a competence office exists; the administrative office is
		' defaulted to the global one first.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			e.Handled = True
			
			If IsNothing.IsNt(C_SedeAmm) = True Then
				C_SedeAmm = Id_SedeGlobale
			End If
			
			If IsNothing.IsNt(C_SedeCompetenza) = False Then
                Me.BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				
				If UsaSedeAmm = True Then
					BPNField.Focus()
				Else
					BPNDcValuta.Focus()
				End If
			End If
			
		End If
		
	End Sub
	
	Private Sub BPNField_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNField.SelectionChangeCommitted
		
		If BPNField.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		' Unlike the competence office, the administrative office is written to the temp table as
		' soon as it is chosen.
		C_SedeAmm = BPNField.SelectedValue
		Me.BPNField.Text = BPNField.GetItemText(BPNField.SelectedItem)

        On Error Resume Next

        cn.Execute("update TempLggBusta" & NomePc & " set idsedeamm = " & C_SedeAmm)

		If Not IsNothing.IsNt(C_SedeAmm) Then
			BPNDcValuta.Focus()
		End If
		
	End Sub
	
	Private Sub BPNField_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNField.Leave
		
		' Both office ids are rewritten on leaving, so changes made elsewhere to C_SedeCompetenza
		' are also saved here.
		If IsNothing.IsNt(C_SedeAmm) = True Then Exit Sub

        cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & C_SedeCompetenza)

        cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & C_SedeAmm)
		
	End Sub
	
	Private Sub BPNField_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNField.Enter

        ' The administrative office cannot be set before a project; focus is sent back to the
        ' project combo.
        If IsNothing.IsNt(C_ProgettoRendiconto) = True Then
            Me.BPNDcProgetto.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_SedeAmm) = True Then
            C_SedeAmm = Id_SedeGlobale
            Me.BPNField.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

        With Me.BPNField
            .Select(0, Len(.Text))
        End With

        ' When UsaSedeAmm is False this combo is only passed through to the currency, so its value
        ' stays the default.
        If UsaSedeAmm() = False Then
            Me.BPNDcValuta.Focus()
            Exit Sub
        End If

	End Sub
	
	Private Sub BPNField_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNField.KeyPress
		
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then

            e.Handled = True

            ' Enter or Tab advances only when an administrative office id exists.
            If Not IsNothing.IsNt(C_SedeAmm) Then BPNDcValuta.Focus()


		End If
		
	End Sub
	
	Private Sub DcCreditore_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcCreditore.KeyUp
		
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyEventArgs.Shift is Boolean; converted to Short it gives 0 for not pressed and -1 for
		' pressed, so each branch below needs Shift released.
		Dim Shift As Short = eventArgs.Shift
		
		
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " From contatti "
			sql = sql & vbCrLf & " where "
			' The same cleaned text is matched against the name, the badge and the two joined, so
			' typing part of either finds the contact.
			sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcCreditore.Text) & "%' "
			sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcCreditore.Text) & "%' "
			sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcCreditore.Text) & "%' "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			
			CaricaCB2(Me.DcCreditore, sql, "nomesocietà", "idcontatto")
			
			On Error Resume Next
			
			
			' Reloading the list clears the text, so the current creditor's label is restored from
			' C_Creditore.
			Me.DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
			
		End If
		
		
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " IdContatto, "
			sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
			sql = sql & vbCrLf & " From contatti "
			sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
			
			CaricaCB2(Me.DcCreditore, sql, "nomesocietà", "idcontatto")
			
			On Error Resume Next
			
			Me.DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
			
		End If
		
		
		' F3 clears Id_Fornitore and sets Ripeti before opening the anagrafica form, then hides
		' this one rather than closing it.
		If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
			Ripeti = True
			
			Id_Fornitore = 0
			Call LoadForm("anagrafica", True)
			Me.Hide()
		Else
			
		End If
	End Sub
	
	Private Sub DcCreditore_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcCreditore.SelectionChangeCommitted
		
		If DcCreditore.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		On Error Resume Next
		
		' The creditor is cleared first, so with CheckFC unchecked a selection leaves C_Creditore
		' at 0.
		C_Creditore = 0
		
		If CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_Creditore = DcCreditore.SelectedValue
			DcCreditore.Text = DcCreditore.GetItemText(DcCreditore.SelectedItem)
			
			' The account is derived from the chosen contact and replaces any account chosen
			' earlier.
			C_Conto = F_IdContoContatti(C_Creditore)
			Me.BPNDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
			
			' A row is updated only when C_riga identifies one and F_UsaContatto accepts the
			' account.
			If IsNothing.IsNt(C_riga) = False Then
				If F_UsaContatto(C_Conto) Then
					
					' These updates touch only the row whose IdTransazione equals C_riga, unlike
					' the header updates that set every row.
					sql = "UPDATE TempLggBusta" & NomePc & " "
					sql = sql & vbCrLf & " SET IdConto = " & C_Conto
					sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
					cn.Execute(sql)
					
					sql = "UPDATE TempLggBusta" & NomePc & " "
					sql = sql & vbCrLf & " SET IdContatto = " & C_Creditore
					sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
					cn.Execute(sql)
					
					Call AggiornaBLines()
					
					Descrizione.Focus()
					
				End If
			End If
			
			Descrizione.Focus()
			
		Else
			
		End If
		
	End Sub
	
	Private Sub DcCreditore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCreditore.Enter
		
		On Error Resume Next
		
		' With CheckFC unchecked the creditor is not used, so focus jumps to Button2.
		If CheckFC.CheckState <> System.Windows.Forms.CheckState.Checked Then
			Me.Button2.Focus()
            Exit Sub
		End If
		
		
		If F_UsaBadge(C_Conto) = True Then
            Me.DcCreditore.Select(0, Len(Me.DcCreditore.Text))
        Else

            If IsNothing.IsNt(C_Conto) = False Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                ' F_IdTipo's text is appended straight after 'From contatti', so it must be empty
                ' or begin with whitespace, and it supplies any filter by account type.
                sql = sql & F_IdTipo(C_Conto)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next

                CaricaCB2(DcCreditore, sql, "nomesocietà", "idcontatto")

                If IsNothing.IsNt(C_Creditore) = False Then
                    Me.DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
                End If
            Else

            End If

            With Me.DcCreditore
                .Select(0, Len(.Text))
            End With
        End If

	End Sub
	
	Private Sub DcCreditore_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCreditore.KeyPress
		
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Only Enter (13) is handled here; a DBNull creditor becomes 0 before focus moves to
		' Descrizione.
		If KeyAscii = 13 Then
			e.Handled = True
			
			On Error Resume Next
			
			If IsDBNull(C_Creditore) = True Then
				C_Creditore = 0
			End If
			
            Descrizione.Focus()

        End If
		
	End Sub
End Class
