' Runs one form page where pay envelope lines are entered. Button7 resets the shared header state
' (project, sites, currency, contact). Button1 checks that state before the debt and envelope are
' loaded. The account combo is filled from the conti table, filtered by the current project, the
' selected option button and the FC checkbox. Button2 adds a new line, and pressing Enter in the
' description rewrites an existing row in a temp table. PD_Conto, BP24_Creditore and BP24_Riga
' carry the current selection between these handlers, and each handler sets them back to 0 when
' its step ends.
Imports ADODB
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Sets the page to its starting state: clears the movement number, sets the ids to 0 and
	''' restores the default currency. The values are reset before BP24_InizializzaBusta and
	''' TabPage13_Enter run, so both of them see the zeroed values.
	''' </summary>
	Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
		On Error Resume Next
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		BP24BNrMov.Text = ""
		PD_ProgR = 0
		PD_SedeAmm = 0
		PD_SedeCom = 0
		' The default currency id is 1001, and BP24DcValuta shows the Valute description looked up
		' by this id after BP24Azzera has run.
		PD_Val = 1001
		PD_Contatto = 0
		TP13Done = False
		
		' Only a global site id greater than 1 is copied to the administrative site; a value of 0
		' or 1 leaves PD_SedeAmm at 0.
		If Identificasede.Id_SedeGlobale > 1 Then
			PD_SedeAmm = Identificasede.Id_SedeGlobale
		End If
		
		BP24Azzera()
		BP24DcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)
		
		BP24_InizializzaBusta()
		
		TabPage13_Enter(Me, e)
		
		BP24Ridimensiona()
		
		BP24Data.Focus()
		
	End Sub
	
	''' <summary>
	''' When FC is not checked, the creditor is set to 0 and focus jumps to BP24Button2, so the
	''' field is skipped. Accounts that use a badge only get their text selected. Other accounts
	''' with a set PD_Conto reload the contact list and then restore the name of the current
	''' creditor.
	''' </summary>
	Private Sub BP24_DcCreditore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24_DcCreditore.Enter
		On Error Resume Next
		
		If BP24CheckFC.CheckState <> System.Windows.Forms.CheckState.Checked Then
			BP24_Creditore = 0
			BP24Button2.Focus()
			Exit Sub
		End If
		
		If F_UsaBadge(PD_Conto) = True Then
			BP24_DcCreditore.Select(0, Len(BP24_DcCreditore.Text))
		Else
			If Not IsNt(PD_Conto) Then
				
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
				' The text returned by F_IdTipo is joined straight after "From contatti" with no
				' separator, so it has to begin with its own space or line break.
				sql = sql & F_IdTipo(PD_Conto)
				sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
				
				On Error Resume Next
				CaricaCB2(BP24_DcCreditore, sql, "nomesocietà", "idcontatto")
				
				If Not IsNt(BP24_Creditore) Then
					BP24_DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", BP24_Creditore)
				End If
			Else
				'si presume che debba scegliere un conto in questa finestra
			End If
			
			' Selects the whole text so the next keystroke replaces it instead of adding to it.
			With BP24_DcCreditore
				.Select(0, Len(BP24_DcCreditore.Text))
			End With
			
		End If
		
	End Sub
	
	Private Sub BP24_DcCreditore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BP24_DcCreditore.KeyPress
		
		' Only Enter is acted on; every other key goes through to the combo unchanged.
		If Asc(eventArgs.KeyChar) <> System.Windows.Forms.Keys.Return Then Exit Sub
		
		eventArgs.Handled = True
		
		On Error Resume Next
		
		' A DBNull creditor is turned into 0 before focus moves on to the description.
		If IsDBNull(BP24_Creditore) Then
			BP24_Creditore = 0
		End If
		
		BP24Descrizione.Focus()
		
	End Sub
	
	''' <summary>
	''' BP24Option10, 11 and 12 are kept exclusive by hand: checking one clears the other two and
	''' reloads the account list for the new filter.
	''' </summary>
	Private Sub BP24Option10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Option10.Click
		If CBool(BP24Option10.Checked) Then
			BP24Option11.Checked = False
			BP24Option12.Checked = False
			BP24CaricaDcBitem()
		End If
	End Sub
	
	Private Sub BP24Option11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Option11.Click
		If CBool(BP24Option11.Checked) Then
			BP24Option10.Checked = False
			BP24Option12.Checked = False
			BP24CaricaDcBitem()
		End If
	End Sub
	
	Private Sub BP24Option12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Option12.Click
		If CBool(BP24Option12.Checked) Then
			BP24Option10.Checked = False
			BP24Option11.Checked = False
			BP24CaricaDcBitem()
		End If
	End Sub
	
	
	
	''' <summary>
	''' Checks the header fields in a fixed order: contact, its registry type, date, envelope date,
	''' project, commercial site, administrative site, currency. The first missing value gets focus
	''' and stops the load. If every check passes, the debt and envelope are loaded and the item
	''' combo is enabled.
	''' </summary>
	Private Sub BP24Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP24Button1.Click
		
		' The envelope is reinitialised before any check runs, so it is reset even when a check
		' fails.
		BP24_InizializzaBusta()
		
		If IsNt(PD_Contatto) Then
			BP24Dipendente.Focus()
			Exit Sub
		End If
		
		BP24_tipoAnafragifa = F_IdTipoAnagrafica(PD_Contatto)
		
		If IsNt(BP24_tipoAnafragifa) Then
			BP24Dipendente.Focus()
			Exit Sub
		End If
		
		If IsNt(BP24Data.Text) Then
			BP24Data.Focus()
			Exit Sub
		End If
		
		If IsNt(BP24DataBusta.Text) Then
			BP24DataBusta.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_ProgR) Then
			BP24DcProgetto.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_SedeCom) Then
			BP24ComboSede.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_SedeAmm) Then
			BP24Field.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_Val) Then
			BP24DcValuta.Focus()
			Exit Sub
		End If
		
		' The employee name goes through Apostrofo before it is handed to BP24BCaricaDebito and
		' BP24BCaricaBusta.
		BP24NomeDip = Apostrofo(BP24NomeDip)
		
		BP24BCaricaDebito()
		
		BP24BCaricaBusta()
		
		BP24Ridimensiona()
		
		BP24DCBItem.Enabled = True
		BP24DCBItem.Focus()
		
	End Sub
	
	''' <summary>
	''' Adds one line. An account is always required. A contact is required when F_UsaContatto says
	''' the account needs one. With FC checked, a description and a creditor are also required.
	''' </summary>
	Private Sub BP24Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP24Button2.Click
		
		If IsNt(PD_Conto) Then
			MsgBox(S_MancaConto)
			Exit Sub
		End If
		
		If F_UsaContatto(PD_Conto) = True Then
			If IsNt(PD_Contatto) Then
				BP24_DcCreditore.Focus()
				Exit Sub
			End If
		End If
		
		' VB And evaluates both sides, so F_UsaContatto and IsNt are called even when the checkbox
		' is unchecked.
		If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked And IsNt(BP24Descrizione.Text) Then
			MsgBox(S_MancaCampoObbl)
			BP24Descrizione.Focus()
			Exit Sub
		End If
		
		If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked And F_UsaContatto(PD_Conto) = True And IsNt(BP24_Creditore) Then
			MsgBox(S_MancaDebitor)
			BP24_DcCreditore.Focus()
			Exit Sub
		End If
		
		' Like "Emol*" matches any description that begins with Emol; for example "Emol 2" is
		' rejected here and again in the description's Enter handler.
		If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked And BP24Descrizione.Text Like "Emol*" Then
			MsgBox("Emol non è ammesso")
			BP24Descrizione.Focus()
			Exit Sub
		End If
		
		BP24BCaricaOneri()
		
		BP24BAggiornaBLines()
		
		BP24Ridimensiona()
		
		BP24Descrizione.Text = ""
		BP24_DcCreditore.Text = ""
		BP24DCBItem.Text = ""
		
		
		' Setting the creditor and account to 0 makes the next line start with nothing selected.
		BP24_Creditore = 0
		PD_Conto = 0
	End Sub
	
	''' <summary>
	''' When FC is unchecked, the description is not used and focus moves straight to BP24Button2.
	''' </summary>
	Private Sub BP24Descrizione_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24Descrizione.Enter
		If BP24CheckFC.CheckState <> System.Windows.Forms.CheckState.Checked Then
			BP24Button2.Focus()
		Else
			With BP24Descrizione
				.Select(0, Len(.Text))
			End With
		End If
		
		
	End Sub
	
	''' <summary>
	''' Opens StrutturaBustaPaga through TreatForms and hides this form; the form is hidden, not
	''' closed.
	''' </summary>
	Private Sub BP24Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP24Button6.Click
		TreatForms.LoadForm("StrutturaBustaPaga", True)
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Does anything only when both N_transizioneRipartita and Sede_PassaggioRipartita are set.
	''' Answering No to S_AskDistr exits without loading m_Ripartisci. Errore is cleared before the
	''' load and read after it, so this form hides only if Errore is still False at that point.
	''' </summary>
	Private Sub BP24Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP24Button3.Click
		
		If Not IsNt(N_transizioneRipartita) And Not IsNt(Sede_PassaggioRipartita) Then
			
			Errore = False
			
			If Not IsNt(N_transizioneRipartita) Then
				
				If MsgBox(S_AskDistr, vbYesNo + vbQuestion) = MsgBoxResult.Yes Then
					
					TreatForms.LoadForm("m_Ripartisci", True)
					
				Else
					
					Exit Sub
					
				End If
				
			Else
				
				TreatForms.LoadForm("m_Ripartisci", True)
				
			End If
			
			If Errore = False Then
				Me.Hide()
			End If
			
			Errore = False
			
		End If
		
	End Sub
	
	''' <summary>
	''' Checking FC selects BP24Option12 and unchecking it selects BP24Option10, then the account
	''' list is rebuilt for the new state.
	''' </summary>
	Private Sub BP24CheckFC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BP24CheckFC.Click
		
		If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
			BP24Option12.Checked = True
			BP24CaricaDcBitem()
		Else
			BP24Option10.Checked = True
			BP24CaricaDcBitem()
		End If
		
	End Sub
	
	''' <summary>
	''' Enter with an existing row (BP24_Riga) rewrites that row's account and description and then
	''' refreshes the lines and the project check. Without a row, Enter only moves focus to
	''' BP24Button2, and only once an account is chosen.
	''' </summary>
	Private Sub BP24Descrizione_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BP24Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		
		If KeyAscii <> System.Windows.Forms.Keys.Return Then
			Exit Sub
		End If
		
		If BP24Descrizione.Text Like "Emol*" Then
			MsgBox("Emol non è ammesso")
			BP24Descrizione.Focus()
			Exit Sub
		End If
		
		If Not IsNt(BP24_Riga) Then
			
			' The table name ends with NomePc, so each computer reads and writes its own copy of
			' TempLggBusta.
			sql = "UPDATE TempLggBusta" & NomePc & " "
			sql = sql & vbCrLf & " SET IdConto = " & CStr(PD_Conto)
			sql = sql & vbCrLf & " Where IdTransazione =" & BP24_Riga
			cn.Execute(sql)
			
			sql = "UPDATE TempLggBusta" & NomePc & " "
			' The description is trimmed and passed through Apostrofo before it is placed inside
			' single quotes.
			sql = sql & vbCrLf & " SET Description = '" & Trim(Apostrofo(BP24Descrizione.Text)) & "'"
			sql = sql & vbCrLf & " Where IdTransazione =" & BP24_Riga
			cn.Execute(sql)
			
			BP24BAggiornaBLines()
			BP24Aggiornariga()
			
			BP24ControllaProgetto()
			
			' Clearing BP24_Riga sends the next Enter to the branch that adds a new line.
			BP24_Riga = 0
			PD_Conto = 0
			BP24DCBItem.Text = ""
			BP24Descrizione.Text = ""
			
			BP24Ridimensiona()
			
		Else
			
			If Not IsNt(PD_Conto) Then
				
				BP24Button2.Focus()
				
			End If
			
		End If
		
	End Sub
	
	''' <summary>
	''' Builds the SELECT behind BP24DCBItem. With FC unchecked, the list is limited to IdMastro =
	''' 4. With FC checked, it allows IdMastro 2 to 4 and leaves out IdGruppi codes that begin with
	''' C.IV. Option12 and the case with no option both accept project 10000001 plus the current
	''' project. Option10 and Option11 accept one project only. Option10 puts ContoReport first in
	''' both the label and the sort.
	''' </summary>
	Public Sub BP24CaricaDcBitem()
		
		If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			If BP24Option12.Checked Then
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				' For example, PD_ProgR = 25 gives "(idprogetto = 10000001) or (idprogetto = 25)";
				' with no project, only the 10000001 clause remains.
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				
				If Not IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " and IdMastro = 4"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			ElseIf BP24Option10.Checked Then
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				' With PD_ProgR = 25 the filter becomes "idprogetto = 25"; only when no project is
				' set does it fall back to 10000001.
				If IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " and IdMastro = 4"
				
				sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
				
			ElseIf BP24Option11.Checked Then
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " and IdMastro = 4"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			Else
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				
				If Not IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " and IdMastro = 4"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			End If
		Else
			
			If BP24Option12.Checked Then
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				
				If Not IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				
				sql = sql & vbCrLf & " )"
				
				' The pattern 'C.IV.%' matches every group code that starts with C.IV., and NOT
				' drops those accounts from the list.
				sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
				sql = sql & vbCrLf & " AND idMastro between 2 and 4"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			ElseIf BP24Option10.Checked Then
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
				sql = sql & vbCrLf & " AND idMastro between 2 and 4"
				
				sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
				
			ElseIf BP24Option11.Checked Then
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " 10000001"
				Else
					sql = sql & PD_ProgR
				End If
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
				sql = sql & vbCrLf & " AND idMastro between 2 and 4"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			Else
				
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
				sql = sql & vbCrLf & " From conti "
				
				sql = sql & vbCrLf & " where ("
				sql = sql & vbCrLf & " (idprogetto = 10000001) "
				
				If Not IsNt(PD_ProgR) Then
					sql = sql & vbCrLf & " or "
					sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
				End If
				
				sql = sql & vbCrLf & " )"
				
				sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
				sql = sql & vbCrLf & " AND idMastro between 2 and 4"
				
				sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				
			End If
			
		End If
		
		' NomeC is shown in the combo and Idconto is kept as the item's value.
		CaricaCB2(BP24DCBItem, sql, "NomeC", "Idconto")
		
		On Error Resume Next
		' Shows the current account again after the reload; errors from the lookup, such as having
		' no account, are ignored.
		BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
		
	End Sub
End Class
