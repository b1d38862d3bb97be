' Drives the contact, project, site, currency and bank/cash account fields of the I_PD form,
' keeping the selected ids in shared PD_* variables. The contact combo is filled on Enter, either
' with all open contacts or with contacts matching the current account, and Enter/Tab on it turns
' the chosen contact into an account (or badge) before focus moves to GCDcCTransitorio. Choosing
' or leaving a project sets PD_ProgR, derives PD_SedeCom from it, reloads the currency list and
' then the bank/cash lists, which depend on PD_SedeCom. INC_Visualizza_G rebuilds the same section
' from already stored ids by calling the Leave handler and INC_Carica_Conti in that order.
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	Private Sub GCDcContatto4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCDcContatto4.Enter
		If Not IsNt(PD_ContoCp) Then
			
		End If
		Dim Badge As Boolean
		' F_UsaBadge decides the list: in badge mode every open contact is offered whatever
		' account is set, and the text shows company name plus badge.
		Badge = F_UsaBadge(PD_ContoCp)
		If Badge Then
			
			sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti" & " WHERE NOT Chiuso = 1"
			sql = sql & vbNewLine & " ORDER BY NomeSocietà + ' ' + Badge"
			' From here to the end of the method, errors are skipped and the next statement runs,
			' so a failed load leaves the combo as it was.
			On Error Resume Next
			CaricaCB(GCDcContatto4, sql, "nomesocietà", "idcontatto")
			
			If Not IsNt(PD_ContattoC) Then
				GCDcContatto4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoC)
			End If
			' Runs after the contact lookup, so when both PD_ContattoC and PD_BadgeC are set, the
			' badge match decides the displayed text.
			If Not IsNt(PD_BadgeC) Then
				GCDcContatto4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", PD_BadgeC)
			End If
			' Selects the whole text so that typing replaces it.
			GCDcContatto4.Select(0, Len(GCDcContatto4.Text))
		Else
			
			If Not IsNt(PD_ContoCp) Then
				
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti"
				
				' Whatever F_IdTipo returns for the account goes between FROM and ORDER BY, so it
				' is what narrows the contact list to this account.
				sql = sql & F_IdTipo(PD_ContoCp)
				
				sql = sql & vbNewLine & " ORDER BY NomeSocietà + ' ' + Badge"
				On Error Resume Next
				CaricaCB(GCDcContatto4, sql, "nomesocietà", "idcontatto")
				
				If Not IsNt(PD_ContattoC) Then
					GCDcContatto4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoC)
				End If
				If Not IsNt(PD_ContattoD) Then
					GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
				End If
				' The account and its Conto_Collegato result are left in shared variables for code
				' outside this method.
				Variabile_passaggio = PD_ContoCp
				Variabile_passaggio1 = Conto_Collegato(PD_ContoCp)
				
			Else
				' With no account set, all open contacts are listed. On Error Resume Next has not
				' run on this path, so errors here are raised.
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti" & " WHERE NOT Chiuso = 1"
				sql = sql & vbNewLine & " ORDER BY NomeSocietà + ' ' + Badge"
				CaricaCB(GCDcContatto4, sql, "nomesocietà", "idcontatto")
				If Not IsNt(PD_ContattoC) Then
					GCDcContatto4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoC)
				End If
				If Not IsNt(PD_ContattoD) Then
					GCDcContatto2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)
				End If
			End If
			GCDcContatto4.Select(0, Len(GCDcContatto4.Text))
		End If
	End Sub
	''' <summary>
	''' Only Enter (13) and Tab (9) act. Handled stops the default key processing.
	''' </summary>
	Private Sub GCDcContatto4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GCDcContatto4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			On Error Resume Next
			If Not IsNt(PD_ContoCp) Then
				Dim Badge As Boolean
				Badge = F_UsaBadge(PD_ContoCp)
				' In badge mode the chosen contact id is turned into a badge code in PD_BadgeC and
				' the contact is cleared. The credit account stays as PD_ContoCp.
				If Badge Then
					
					
					
					If Not IsNt(PD_ContattoC) Then
						Id_Badge = PD_ContattoC
						PD_BadgeC = F_Badge(Id_Badge)
					End If
					PD_ContattoC = Nothing
					GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
					
					
					GCDcCTransitorio.Focus()
					
					Exit Sub
				End If
			End If
			' VB And does not short-circuit, so F_UsaBadge is called even when no contact is set.
			' With a contact and no badge mode, the contact's type supplies IDConto, which
			' overwrites PD_ContoCp.
			If Not IsNt(PD_ContattoC) And Not F_UsaBadge(PD_ContoCp) Then
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &  _
				" tipoanagrafica.IDConto, " &  _
				" tipoanagrafica.idconto1, " &  _
				" contatti.IdContatto " &  _
				" FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " &  _
				" where idcontatto = " & PD_ContattoC
				
				' rrcd21 is closed on both outcomes before leaving, so the next Open on the shared
				' recordset does not find it open.
				rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If Not rrcd21.EOF Then
					
					PD_ContoCp = rrcd21("idconto").Value
					rrcd21.Close()
					If Not IsNt(PD_ContoCp) Then
						GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
					End If
					
					GCDcCTransitorio.Focus()
					Exit Sub
					
				Else
					rrcd21.Close()
					PD_ContattoC = Nothing
					GCDcContatto4.Focus()
					Exit Sub
				End If
				
			ElseIf Not IsNt(PD_ContattoC) And IsNt(PD_ContoCp) Then 
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " &  _
				" tipoanagrafica.IDConto, " &  _
				" tipoanagrafica.idconto1, " &  _
				" contatti.IdContatto " &  _
				" FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " &  _
				" where idcontatto = " & PD_ContattoC
				
				rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If Not rrcd21.EOF Then
					
					PD_ContoCp = rrcd21("idconto").Value
					rrcd21.Close()
					If Not IsNt(PD_ContoCp) Then
						GCDcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
					End If
					
					GCDcCTransitorio.Focus()
					Exit Sub
					
				Else
					rrcd21.Close()
				End If
			Else
				' No usable contact: the selection and text are cleared.
				Close_rrcd()
				PD_ContattoC = Nothing
				GCDcContatto4.Text = ""
				GCDcContatto4.Focus()
				If F_UsaBadge(PD_ContoCp) Then
					If Not IsNt(PD_ContattoC) Then
						Id_Badge = PD_ContattoC
						PD_BadgeC = F_Badge(Id_Badge)
					End If
					PD_ContattoC = Nothing
					GCDcContatto4.Text = ""
					GCDcContatto4.Focus()
					Exit Sub
				End If
			End If
			' Also reached from the else branch when badge mode is off, so focus ends on
			' GCDcCTransitorio there too.
			GCDcCTransitorio.Focus()
		End If
	End Sub
	''' <summary>
	''' Reloads the project section from stored ids, with the busy cursor shown meanwhile.
	''' </summary>
	Private Sub INC_Visualizza_G()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		On Error Resume Next
		INC_DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
		' Calling the Leave handler sets PD_SedeCom from the project, and the site text below
		' relies on that.
		INC_DcProgetto_Leave(INC_DcProgetto, New System.EventArgs())
		INC_Carica_Conti()
		
		
		
		
		
		' The administrative site falls back to the global site only when none is stored.
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		INC_DcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
		CaricaCB(Inc_DCValuta, StringaCaricaValute(PD_SedeCom), "descrizione", "id")
		' For project 10000001 the currency list built for the site is replaced by the one for
		' site 1.
		If PD_ProgR = 10000001 Then
			CaricaCB(Inc_DCValuta, StringaCaricaValute(1), "descrizione", "id")
		End If
		
		
		On Error Resume Next
		Inc_DCValuta.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
		
		
		
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Fills the bank and cash account combos and shows the stored accounts.
	''' </summary>
	Private Sub INC_Carica_Conti()
		TblInput = "select "
		TblInput = TblInput & " conti.IdConto, "
		TblInput = TblInput & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto"
		TblInput = TblInput & " FROM conti "
		TblInput = TblInput & " where "
		TblInput = TblInput & "(idGruppi like 'C.IV%' and IdMastro =3)  "
		
		TblInput = TblInput & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
		
		' The list query comes from StringaBancaLoco for PD_SedeCom, so PD_SedeCom must be set
		' before this runs.
		TblInput = StringaBancaLoco(PD_SedeCom, 0)
		CaricaCB(INC_DCBItem_0, TblInput, "nomeconto", "Idconto")
		' Both combos get the same account list. Only the shown text differs, from PD_ContoBanca
		' and PD_Ccassa.
		CaricaCB(INC_DCBItem_1, TblInput, "nomeconto", "Idconto")
		
		On Error Resume Next
		If Not IsNt(PD_ContoBanca) Then
			INC_DCBItem_0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
		End If
		If Not IsNt(PD_Ccassa) Then
			INC_DCBItem_1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
		End If
		
	End Sub
	
	''' <summary>
	''' An empty selection is ignored, and PD_ProgR keeps its previous value.
	''' </summary>
	Private Sub INC_DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles INC_DcProgetto.SelectionChangeCommitted
		' memorizzo valore
		
		If INC_DcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		Else
			PD_ProgR = INC_DcProgetto.SelectedValue
		End If
		
		' memorizzo testo
		INC_DcProgetto.Text = INC_DcProgetto.GetItemText(INC_DcProgetto.SelectedItem)
		Dim annoint As Date
		Dim annoi As Date
		' The implicit conversion raises an error if the date text is not a valid date, because no
		' error trap is active here.
		annoint = INC_IdDate.Text
		annoi = INC_IdDate.Text
		' If the date does not fit the project and global site, the method stops before any site,
		' currency or account is changed.
		If Not ControllaDate(annoint, annoi, PD_ProgR, Id_SedeGlobale) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			INC_IdDate.Focus()
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If UsaSedeAmm Then
			INC_DcSedeAmm.Visible = True
		Else
			INC_DcSedeAmm.Visible = False
		End If
		' Project 10000001 keeps the current PD_SedeCom with a white site field. Any other project
		' takes its site from Sede_progetto and a different back color.
		If PD_ProgR = 10000001 Then
			INC_DcSede.BackColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(Color.White))
			sql = StringaDcValute()
			CaricaCB(Inc_DCValuta, sql, "descrizione", "id")
		Else
			PD_SedeCom = Sede_progetto(PD_ProgR)
			INC_DcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			sql = StringaDcValute()
			CaricaCB(Inc_DCValuta, sql, "descrizione", "id")
		End If
		' Empty ids default to the global site, and the currency defaults to the global site's
		' currency.
		If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
		If IsNt(PD_SedeCom) Then PD_SedeCom = Id_SedeGlobale
		If IsNt(PD_Val) Then PD_Val = F_IdValutaSede(Id_SedeGlobale)
		Inc_DCValuta.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
		INC_DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
		INC_DcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
		INC_DcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Accounts reload last because their query depends on the PD_SedeCom set above.
		INC_Carica_Conti()
		If PD_ProgR > 10000001 Then
			If UsaSedeAmm Then
				INC_DcSedeAmm.Focus()
			Else
				INC_DCBItem_0.Focus()
			End If
		Else
			If UsaSedeAmm Then
				INC_DcSedeAmm.Focus()
			Else
				INC_DCBItem_0.Focus()
			End If
		End If
		
	End Sub
	''' <summary>
	''' The project can only be entered once the date is valid. Formatta_data rewrites Val_Data and
	''' sets valida.
	''' </summary>
	Private Sub INC_DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_DcProgetto.Enter
		If Not IsDate(INC_IdDate.Text) Then
			INC_IdDate.Focus()
			Exit Sub
		End If
		Val_Data = INC_IdDate.Text
		Call Formatta_data(Val_Data, valida)
		' When the date is blank and not valid, neither branch runs and focus stays on the
		' project.
		If Not valida And Not IsNt(Val_Data) Then
			INC_IdDate.SelectionStart = 0
			INC_IdDate.SelectionLength = Len(INC_IdDate.Text)
			INC_IdDate.Focus()
			
		ElseIf valida Then 
			INC_IdDate.Text = Val_Data
			' A valid date is then checked by DataDefinitivaLeggi, and a rejected one sends focus
			' back to the date.
			If Not DataDefinitivaLeggi(CDate(INC_IdDate.Text)) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
				INC_IdDate.Focus()
				Exit Sub
			End If
			INC_DcProgetto.Focus()
		End If
		
		
	End Sub
	''' <summary>
	''' On Enter/Tab, a project above 10000001 goes straight to the administrative site. Otherwise a
	''' known site goes on to the administrative site or the bank account, and an unknown site
	''' unlocks the site combo.
	''' </summary>
	Private Sub INC_DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles INC_DcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If PD_ProgR > 10000001 Then
				INC_DcSedeAmm.Focus()
			Else
				
				If Not IsNt(PD_SedeCom) Then
					If UsaSedeAmm Then
						INC_DcSedeAmm.Focus()
					Else
						INC_DCBItem_0.Focus()
					End If
				Else
					INC_DcSede.Enabled = True
					INC_DcSede.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub INC_DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles INC_DcProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Keys keeps modifiers above the low 16 bits (Shift &H10000, Ctrl &H20000, Alt &H40000).
		' Example: Shift+Delete gives 1, so 0 means no modifier.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Delete clears project and sites, then restores the administrative site when the global
		' site id is above 1.
		If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
			PD_ProgR = Nothing
			PD_SedeCom = Nothing
			PD_SedeAmm = Nothing
			If Id_SedeGlobale > 1 Then
				PD_SedeAmm = Id_SedeGlobale
			End If
		End If
		' F8 lists open projects whose short title contains the typed text, passed through
		' Controlla_Likestringa before it goes into the LIKE pattern.
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " titolobreve like '%" & Controlla_Likestringa(INC_DcProgetto.Text) & "%' "
			sql = sql & vbNewLine & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			
			CaricaCB(INC_DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			INC_DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			INC_DcProgetto.SelectionStart = 0
			INC_DcProgetto.SelectionLength = Len(INC_DcProgetto.Text)
		End If
		' F9 lists every project, closed ones included.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbNewLine & "    order by titolobreve"
			
			
			CaricaCB(INC_DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			INC_DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			INC_DcProgetto.SelectionStart = 0
			INC_DcProgetto.SelectionLength = Len(INC_DcProgetto.Text)
		End If
	End Sub
	''' <summary>
	''' Leaving the project sets the site from it. Project 10000001 gets the currencies of site 1,
	''' and any other project gets those of its own site.
	''' </summary>
	Private Sub INC_DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_DcProgetto.Leave
		
		
		If ((Not IsNt(PD_ProgR))) Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
			INC_DcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			If PD_ProgR = 10000001 Then
				CaricaCB(Inc_DCValuta, StringaCaricaValute(1), "descrizione", "id")
			Else
				CaricaCB(Inc_DCValuta, StringaCaricaValute(PD_SedeCom), "descrizione", "id")
				
			End If
			On Error Resume Next
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Stores the bank account id and moves on to the cash account combo.
	''' </summary>
	Private Sub INC_DCBItem_0_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles INC_DCBItem_0.SelectionChangeCommitted
		' memorizzo valore
		
		If INC_DCBItem_0.SelectedValue Is Nothing Then
			Exit Sub
		Else
			PD_ContoBanca = INC_DCBItem_0.SelectedValue
		End If
		
		' memorizzo testo
		INC_DCBItem_0.Text = INC_DCBItem_0.GetItemText(INC_DCBItem_0.SelectedItem)
		INC_DCBItem_1.Focus()
	End Sub
	
End Class
