' Drives a data-entry form where the user chooses a date, a project, its site and administrative
' site, an amount, a first bank account, bank charges and an expense account, with Enter or Tab
' moving focus from field to field. Each choice is kept in shared fields such as
' C_ProgettoRendiconto, C_SedeC, C_SedeAmm, C_ContoDebito and C_ContoSpese. Later handlers read
' these fields back to fill combo text through CaricaValoriControlli.CaricaValore. Leaving the
' project combo reloads the account lists, so the project is picked before the bank and expense
' combos are filled. NettoCambiato shows the amount minus bank charges and is recomputed whenever
' either field is confirmed.
Partial Friend Class TransfersAcquistoValutaCorr
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Fills both bank combos from one filtered account query and the expense combo from an
   ''' unfiltered one, then shows the names of the accounts already held in C_ContoSpese,
   ''' C_ContoDebito and C_ContoCredito.
   ''' </summary>
   Private Sub Carica_Conti()
      ' Appended after the closing parenthesis of the WHERE clause, so it removes accounts whose
      ' ContoReport ends in .0 or .00 from both group branches.
      Stringa = " and not (conti.ContoReport like '%.0')  and not (conti.ContoReport like '%.00')"
      sql = "select "

      sql = sql & vbCrLf & " conti.IdConto, "
      sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
      sql = sql & vbCrLf & " conti.IdProgetto,"
      sql = sql & vbCrLf & " conti.IdGruppoCoge,"
      sql = sql & vbCrLf & " conti.IDTipoConto, "
      sql = sql & vbCrLf & " conti.idmastro,  "
      sql = sql & vbCrLf & " gruppicoge.budgetitem, "
      sql = sql & vbCrLf & " conti.idchiave "

      sql = sql & vbCrLf & " from conti "
      sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
      sql = sql & vbCrLf & " WHERE     "
      ' AND binds tighter than OR, so a row passes when its group starts with C.IV. and IDMacro is
      ' 3, or when its group is exactly D.03.I and IDMacro is 2.
      sql = sql & vbCrLf & " ((gruppicoge.IdGruppi LIKE N'C.IV.%') AND (IDMacro = 3)"
      sql = sql & vbCrLf & "  OR (gruppicoge.IdGruppi = N'D.03.I') AND (IDMacro = 2))"

      sql = sql & Stringa
      sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "

      ' DCBanca1 and DcBanca2 get the same list, with NomeConto shown and idconto as the value.
      CaricaValoriControlli.CaricaCB(DCBanca1, sql, "NomeConto", "idconto")
      CaricaValoriControlli.CaricaCB(DcBanca2, sql, "NomeConto", "idconto")

      On Error Resume Next
      On Error Resume Next
      ' This second query has no WHERE, so the expense combo lists every account joined to a
      ' group.
      sql = "select "
      sql = sql & vbCrLf & " IdConto, "
      sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
      sql = sql & vbCrLf & " IdProgetto,"
      sql = sql & vbCrLf & " IdGruppoCoge,"
      sql = sql & vbCrLf & " conti.IDTipoConto, "
      sql = sql & vbCrLf & " conti.idmastro,  "
      sql = sql & vbCrLf & " gruppicoge.budgetitem"
      sql = sql & vbCrLf & " from conti "
      sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
      sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "

      CaricaValoriControlli.CaricaCB(DcSpese, sql, "NomeConto", "idconto")
      On Error Resume Next
      On Error Resume Next
      ' Each lookup turns a stored account id back into the "name report" text used as the combo
      ' display, so a saved choice shows again after a reload.
      DcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)
      DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
      DcBanca2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
   End Sub
	Private Sub AmountInEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInEuro.Enter
		With AmountInEuro
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' On Enter (13) or Tab (9), a numeric amount is formatted to two decimals, NettoCambiato is
	''' recomputed and focus moves on. A non-numeric amount stays selected for retyping.
	''' </summary>
	Private Sub AmountInEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInEuro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(AmountInEuro.Text) Then
				
				If IsNothing.IsNt(AmountInEuro.Text) Then
					
					AmountInEuro.Focus()
					
				Else
					Dim Testo As String = AmountInEuro.Text
					ErrorHandling.ControllaVirgola(Testo)
					AmountInEuro.Text = FormatNumber(Testo, 2)
					
					' Net starts as the amount alone and is replaced by amount minus charges when
					' charges exist; for example 1000 and 12.50 give 987.50.
					NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0, 2)
					If IsNothing.IsNt(Bankcharges.Text) = False Then
						NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0 - (CDbl(Bankcharges.Text) + 0), 2)
					End If
					If IsNothing.IsNt(AmountInEuro.Text) = True Then
						Iddate.Focus()
					Else
						DCBanca1.Enabled = True
						DCBanca1.Focus()
					End If
				End If
			Else
				
				With AmountInEuro
					.Select(0, Len(.Text))
				End With
				AmountInEuro.Focus()
			End If
		End If
		' Handled is set only for a zero key code, so Enter and Tab still reach the text box.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
		With Bankcharges
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Same Enter or Tab handling as the amount field, with the charges formatted to two decimals
	''' and the net recomputed only when an amount is present.
	''' </summary>
	Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			If IsNumeric(Bankcharges.Text) Then
				Dim Testo As String = Bankcharges.Text
				ErrorHandling.ControllaVirgola(Testo)
				Bankcharges.Text = FormatNumber(Testo, 2)
				If IsNothing.IsNt(AmountInEuro.Text) = False Then
					NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0, 2)
				End If
				If IsNothing.IsNt(Bankcharges.Text) = False And IsNothing.IsNt(AmountInEuro.Text) = False Then
					NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0 - (CDbl(Bankcharges.Text) + 0), 2)
				End If
				' When IsNt reports the charges text, focus goes to DataCombo2; otherwise it goes
				' to the expense account.
				If IsNothing.IsNt(Bankcharges.Text) = True Then
					DataCombo2.Focus()
				Else
					DcSpese.Focus()
				End If
			Else
				
				' Non-numeric charges become 0.00, and NettoCambiato goes back to the amount alone.
				Bankcharges.Text = FormatNumber(0, 2)
				If IsNothing.IsNt(AmountInEuro.Text) = False Then
					NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0, 2)
				End If
				DcSpese.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
   ''' <summary>
   ''' Stores the chosen project id. Projects above 10000000 get their site from
   ''' Funzioni.Sede_progetto and unlock the amount; for any other non-empty id, ComboSede is
   ''' enabled so the site is chosen by hand.
   ''' </summary>
   Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
      If Not DcProgetto.SelectedValue Is Nothing Then
         C_ProgettoRendiconto = DcProgetto.SelectedValue
         DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

			' The site lookup and defaulting only run for ids above 10000000.
			If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000000 Then
            C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            ' The administrative site takes the project site only when none is set yet, so an
            ' earlier choice is kept.
            If IsNothing.IsNt(C_SedeAmm) = True Then
               C_SedeAmm = C_SedeC
            End If

            ' Both site combos show the city text from elencosedi for the stored site ids.
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            AmountInEuro.Enabled = True
            AmountInEuro.ReadOnly = False
            If Funzioni.UsaSedeAmm = True Then
               ComboSedeAmm.Focus()
            Else
               AmountInEuro.Focus()
            End If
         Else
				' For lower project ids, the site must be chosen in ComboSede, which is enabled
				' and recoloured here.
				If IsNothing.IsNt(C_ProgettoRendiconto) = False Then
					ComboSede.Enabled = True
					ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
					ComboSede.Focus()
				End If
         End If

      End If
   End Sub
	''' <summary>
	''' Entering the project combo first checks the date in Iddate with ControllaDate, passing it as
	''' both range ends. On failure the S_WrongDate message is shown and focus goes back to the
	''' date.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		
		If IsDate(Iddate.Text) = True Then
	
			If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
			Else
				DcProgetto.Select(0, Len(DcProgetto.Text))
			End If
		Else
			Iddate.Focus()
		End If
	End Sub
	
   ''' <summary>
   ''' Enter repeats the site logic of the selection handler for the project already held in
   ''' C_ProgettoRendiconto, without reading the combo value.
   ''' </summary>
   Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
      If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
			If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000000 Then
            C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)

            If IsNothing.IsNt(C_SedeC) = False Then
               If IsNothing.IsNt(C_SedeAmm) = True Then
                  C_SedeAmm = C_SedeC
               End If
            End If

            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)

            AmountInEuro.Enabled = True
            AmountInEuro.ReadOnly = False
            If Funzioni.UsaSedeAmm = True Then
               ComboSedeAmm.Focus()
            Else
               AmountInEuro.Focus()
            End If
         Else
				If IsNothing.IsNt(C_ProgettoRendiconto) = False Then
					ComboSede.Enabled = True
					ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
					ComboSede.Focus()
				End If
         End If

      End If
   End Sub
   ''' <summary>
   ''' F8 reloads the project list filtered by the typed text, and F9 reloads every project; both
   ''' keep the current project's title shown and selected.
   ''' </summary>
   Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
      Dim keyCode As Short = eventArgs.KeyCode
      ' Modifier keys sit above the low 16 bits of KeyData, so this quotient is zero only when no
      ' Shift, Ctrl or Alt is held.
      Dim Shift As Short = eventArgs.KeyData \ &H10000

      If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
         ' The base query contains no "where", so the jump appends " where " and skips the " and "
         ' line.
         sql = "Select id,titolobreve from progetti"


         If InStr(1, sql, "where") <> 0 Then
         Else
            sql = sql & vbCrLf & " where "
            GoTo progresso_rapido
         End If
         sql = sql & vbCrLf & " and "
progresso_rapido:
         ' The typed text goes through Controlla_Likestringa before being placed inside the LIKE
         ' pattern.
         sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
         ' F8 lists only projects whose chiuso flag is 0 or null, while the F9 list below has no
         ' such filter.
         sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
         CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

         On Error Resume Next

         DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

         With DcProgetto
            .Select(0, Len(.Text))
         End With
      End If

      If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
         sql = "Select id,titolobreve from progetti"

         sql = sql & vbCrLf & "    order by titolobreve"
         CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
         On Error Resume Next

         DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

         With DcProgetto
            .Select(0, Len(.Text))
         End With
      End If
   End Sub

   ''' <summary>
   ''' Account lists are rebuilt on every exit from the project combo.
   ''' </summary>
   Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
      Carica_Conti()
      Carica_Conti_C_spese()
   End Sub
   
   ''' <summary>
   ''' Stores the first bank account and moves on to the charges field; an empty selection leaves
   ''' everything unchanged.
   ''' </summary>
   Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBanca1.SelectionChangeCommitted
      If DCBanca1.SelectedValue Is Nothing Then
         Exit Sub
      Else
         C_ContoDebito = DCBanca1.SelectedValue
         DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
         Bankcharges.Focus()
      End If
   End Sub
	
	''' <summary>
	''' Enter or Tab advances to the charges only once C_ContoDebito holds a value.
	''' </summary>
	Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
			If IsNothing.IsNt(C_ContoDebito) Then
				Exit Sub
			End If
			Bankcharges.Focus()
		End If
	End Sub
   ''' <summary>
   ''' When the chosen expense account passes ValutaIdeale.F_UsaBadge, the Scegli_Badge panel is
   ''' shown and its contact combo takes focus.
   ''' </summary>
   Private Sub DcSpese_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Leave
  
		If IsNothing.IsNt(C_ContoSpese) = False Then
			If ValutaIdeale.F_UsaBadge(C_ContoSpese) = True Then
				Scegli_Badge.Visible = True
				Scegli_Badge.DCContatti.Focus()
			End If
		End If
   End Sub
	
   ''' <summary>
   ''' On entry, a project above 10000000 sets the site itself. The administrative site is defaulted
   ''' from it, and focus skips ahead to the administrative site or the amount, depending on
   ''' Funzioni.UsaSedeAmm.
   ''' </summary>
   Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
		
		
		If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000000 Then
			
			C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
			If IsNothing.IsNt(C_SedeAmm) = True And IsNothing.IsNt(C_SedeC) = False Then
				C_SedeAmm = C_SedeC
			End If
			
			ComboSedeAMM.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm) ' debe correspondere all'elenco fornito nella primcipale nella studio
			If IsNothing.IsNt(C_SedeAmm) = False Then
				ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm) ' debe correspondere all'elenco fornito nella primcipale nella studio
			End If
			
			If Funzioni.UsaSedeAmm = True Then
				ComboSedeAMM.Focus()
			Else
				AmountInEuro.Focus()
			End If
		End If

	End Sub
	
	''' <summary>
	''' A manual site choice also fills an empty administrative site. When Funzioni.UsaSedeAmm is
	''' false, the amount field is unlocked here, because the administrative site step is skipped.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then
			Exit Sub
		Else
			C_SedeC = ComboSede.SelectedValue
			ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
			If IsNothing.IsNt(C_SedeAmm) = True And IsNothing.IsNt(C_SedeC) = False Then
				C_SedeAmm = C_SedeC
			End If
			
			ComboSedeAMM.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm) ' debe correspondere all'elenco fornito nella primcipale nella studio
			
			If Funzioni.UsaSedeAmm = True Then
				ComboSedeAMM.Focus()
			Else
				AmountInEuro.Enabled = True
				AmountInEuro.ReadOnly = False
				AmountInEuro.Focus()
			End If
		End If
	End Sub
   ''' <summary>
   ''' Keyboard version of the site confirmation: it redisplays the stored site, defaults the
   ''' administrative site and then follows the same focus rule.
   ''' </summary>
   Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
      If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
			If IsNothing.IsNt(C_SedeC) = False Then
				
				ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC) ' debe correspondere all'elenco fornito nella primcipale nella studio
			End If
			If IsNothing.IsNt(C_SedeAmm) = True And IsNothing.IsNt(C_SedeC) = False Then
				C_SedeAmm = C_SedeC
			End If
			
			ComboSedeAMM.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm) ' debe correspondere all'elenco fornito nella primcipale nella studio

			If Funzioni.UsaSedeAmm = True Then
				ComboSedeAMM.Focus()
			Else
				AmountInEuro.Enabled = True
				AmountInEuro.ReadOnly = False
				AmountInEuro.Focus()
			End If
		End If
	End Sub
   ''' <summary>
   ''' Choosing an administrative site overrides any default copied from the site and unlocks the
   ''' amount.
   ''' </summary>
   Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
      If ComboSedeAMM.SelectedValue Is Nothing Then
			Exit Sub
		Else
			C_SedeAmm = ComboSedeAMM.SelectedValue
			ComboSedeAMM.Text = ComboSedeAMM.GetItemText(ComboSedeAMM.SelectedItem)
			AmountInEuro.Enabled = True
			AmountInEuro.ReadOnly = False
			AmountInEuro.Focus()
		End If
	End Sub
	''' <summary>
	''' Redisplays the stored administrative site, then selects all its text so typing replaces it.
	''' </summary>
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		If IsNothing.IsNt(C_SedeAmm) = False Then
			ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm) ' debe correspondere all'elenco fornito nella primcipale nella studio
		End If
		ComboSedeAMM.Select(0, Len(ComboSedeAMM.Text))
	End Sub
	''' <summary>
	''' Enter or Tab keeps the stored administrative site, shows its city and unlocks the amount
	''' even when no site is stored.
	''' </summary>
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
			If IsNothing.IsNt(C_SedeAmm) = False Then
				
				ComboSedeAMM.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm) ' debe correspondere all'elenco fornito nella primcipale nella studio
			End If

			AmountInEuro.Enabled = True
			AmountInEuro.ReadOnly = False
			AmountInEuro.Focus()
		End If
	End Sub
   
End Class
