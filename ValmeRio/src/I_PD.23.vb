' Event handlers for a Windows Forms dialog that move focus between input fields on Enter or Tab
' and fill two combo boxes, one of accounts and one of contacts, from SQL text built at run time.
' The account list depends on which radio option is checked and on the shared project value
' PD_ProgR, and it leaves out special account ids held in shared variables. The contact list
' depends on the account held in PD_ContoCp: F_UsaBadge and F_UsaContatto decide whether the list
' is filtered and whether the shown text is matched by badge. Leaving the contact box can read
' PD_ContoCp back from the chosen contact, and clears the contact when that account uses neither
' badge nor contact. Every query is written into the shared sql variable, which each method
' rebuilds from scratch before calling CaricaCB.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Keeps the three Scd options exclusive by unchecking the other two, then reloads through
	''' ScdCaricaDcBitem; unchecking raises no reload because of the Checked test.
	''' </summary>
	Private Sub ScdOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdOption12.Click
		
		' eventSender is typed Object, so with Option Strict Off the Checked property is resolved
		' by late binding at run time.
		If eventSender.Checked Then
			ScdOption10.Checked = False
			ScdOption11.Checked = False
			ScdCaricaDcBitem()
		End If
	End Sub
	
	Private Sub ScdRef_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ScdRef_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Keys.Enter equals 13, the carriage return character, and 9 is the Tab character; setting
		' Handled keeps the key out of the text box before focus moves on.
		If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ScdNrPr.Focus()
		End If
	End Sub
	
	Private Sub ScdNrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ScdNrPr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' The currency box is enabled first because a disabled control cannot take focus.
			ScdDcValute.Enabled = True
			ScdDcValute.Focus()
		End If
		Return
	End Sub
	
	Private Sub ScdNrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScdNrPr.Enter
		With ScdNrPr
			' Selecting the whole text on entry lets typing replace the old number; on an empty
			' box Len gives 0 and nothing is selected.
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	''' <summary>
	''' Resets the shared account, contact and badge state and the form fields before a new entry;
	''' the two amounts restart as "0,00", written with a comma decimal separator.
	''' </summary>
	Private Sub ScdPrepara_inserimento()
		PD_Conto = Nothing
		PD_Contatto = Nothing
		N_Badge = ""
		ScdNrPr.Text = ""
		ScdNumeroFattura.Text = ""
		ScdDataFattura.Text = ""
		ScdCheck3.CheckState = System.Windows.Forms.CheckState.Unchecked
		ScdAccount.Text = "0,00"
		ScdAccountE.Text = "0,00"
	End Sub
	
	''' <summary>
	''' Builds the account query for SIDCBItem. The SIOption12 branch and the final Else build the
	''' same text: accounts of project 10000001 plus PD_ProgR when set, shown and sorted as name
	''' then report code. SIOption10 and SIOption11 take a single project, PD_ProgR or 10000001 when
	''' it is not set, and differ only in order, with SIOption10 putting the report code first.
	''' </summary>
	Private Sub SICaricaDcBitem()
		If SIOption12.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			' The OR clause is added only when IsNt is false for PD_ProgR; with 42 it yields
			' "(idprogetto = 10000001) or (idprogetto = 42)".
			If Not IsNt(PD_ProgR) Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
			End If
			sql = sql & vbCrLf & " )"
			' LIKE '%.0' matches report codes ending in ".0", so "3.0" is dropped while "3.01"
			' stays.
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("
			' The first three ids go into the NOT list unconditionally, and each later id only
			' when IsNt is false for it, so the list always has at least three terms.
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			If Not IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti
			End If
			If Not IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor
			End If
			If Not IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
			End If
			If Not IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
			End If
			If Not IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			
		ElseIf SIOption10.Checked = True Then 
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			' The project id is joined straight after "idprogetto =  " with no line break, so
			' PD_ProgR = 42 gives "idprogetto =  42".
			If IsNt(PD_ProgR) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & PD_ProgR
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			If Not IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti
			End If
			If Not IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor
			End If
			If Not IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
			End If
			If Not IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
			End If
			If Not IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
			
		ElseIf SIOption11.Checked = True Then 
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(PD_ProgR) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & PD_ProgR
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			If Not IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti
			End If
			If Not IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor
			End If
			If Not IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
			End If
			If Not IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
			End If
			If Not IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		Else
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If Not IsNt(PD_ProgR) Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			If Not IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti
			End If
			If Not IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor
			End If
			If Not IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor
			End If
			If Not IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco
			End If
			If Not IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco
			End If
			If Not IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		
		' Fills the box with NomeConto as display text and idconto as value, then shows the
		' current PD_ContoCp as name followed by report code.
		Call CaricaCB(SIDCBItem, sql, "NomeConto", "idconto")
		' From here run-time errors are ignored, so a failed lookup leaves the box text as it was.
		On Error Resume Next
		SIDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
	End Sub
	
	
	
	''' <summary>
	''' Stores the chosen contact id in the shared PD_ContattoCp and copies its display text; with
	''' no selection the shared state is left as it was.
	''' </summary>
	Private Sub SIDcContatto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SIDcContatto.SelectionChangeCommitted
		If SIDcContatto.SelectedValue Is Nothing Then
			Exit Sub
		Else
			PD_ContattoCp = SIDcContatto.SelectedValue
			SIDcContatto.Text = SIDcContatto.GetItemText(SIDcContatto.SelectedItem)
			
			SIData.Focus()
			
		End If
	End Sub
	
	''' <summary>
	''' Reloads the contact list on entry in one of three ways: filtered by account type when the
	''' account does not use badges, the full list matched by badge when it does, and the full list
	''' when PD_ContoCp is not set.
	''' </summary>
	Private Sub SIDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDcContatto.Enter
		'1223 inizio 27/11/2012 chiamo la funzione che mi dice al Id_conto corrisponde un conto
		'in cui contibadge = "S" ovvero in cui si deve usare il conto Badge
		If Not IsNt(PD_ContoCp) Then
			If Not F_UsaBadge(PD_ContoCp) Then
				'il conto associato al registro non prevede questa opzione per cui
				'ho sostituito ContoBadge con Contatto
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"

				If F_UsaContatto(PD_ContoCp) Then
					' The text returned by F_IdTipo is appended after "FROM contatti" with no
					' separator, ahead of the ORDER BY.
					sql = sql & F_IdTipo(PD_ContoCp)
				End If
				sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
				Call CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")
			Else
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"

				sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

				Call CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")
				' Id_Badge and P_BadgeOri are shared; when PD_ContattoCp is not set, P_BadgeOri
				' keeps whatever an earlier call left there.
				If Not IsNt(PD_ContattoCp) Then
					Id_Badge = PD_ContattoCp
					P_BadgeOri = F_Badge(Id_Badge)
				End If
				If Not IsNt(P_BadgeOri) Then
					' CaricaLikeValore looks the contact up by badge rather than by id, so the
					' text follows the badge of the original contact.
					SIDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
				End If
			End If

		Else
			sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"

			sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
			Call CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")
		End If
		'1223 fine 27/11/2012

		If Not IsNt(PD_ContattoCp) Then SIDcContatto.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
		' When PD_ContattoCp is set, the line above has already replaced any badge-based text with
		' the contact found by id; selecting all of it lets typing overwrite it.
		SIDcContatto.Select(0, Len(SIDcContatto.Text))
		
	End Sub
	
	Private Sub SIDcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SIDcContatto.KeyPress
		' Enter or Tab moves straight to the date field, the same as a committed selection.
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			SIData.Focus()
		End If
	End Sub
	
	Private Sub SIDcContatto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDcContatto.Leave
		'70
		'il cerca non funziona
		'non ne viene fuori dal codice
		'quindi poniamolo a cuscinetto
		'Fine 70 gennaio 09
		'60
		'il testo del contatto deve essere pulito quando uscendo si sia in un conto diverso
		'da quello associato a badge
		'cerchiamo per cui ogni volta come era in origine il contatto e se si e' dovuto ripulirlo
		'lo ripuliamo
		'1223 inizio 27/11/2012 ho sostituito chiamata
		On Error Resume Next
		' For a badge account the text is refreshed from the badge and the method exits, skipping
		' the account reload and clearing below.
		If Not IsNt(PD_ContoCp) Then
			If F_UsaBadge(PD_ContoCp) Then
				If Not IsNt(PD_ContattoCp) Then
					Id_Badge = PD_ContattoCp
					P_BadgeOri = F_Badge(Id_Badge)
				End If
				On Error Resume Next
				If Not IsNt(P_BadgeOri) Then
					SIDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
				End If
				Exit Sub
				'end 70
			End If
		End If
		
		'1223 fine 27/11/2012
		
		If Not IsNt(PD_ContattoCp) Then
			' When the account does not use badges, the account is read back from the chosen
			' contact and shown in SIDCBItem, so the check below sees the reloaded account, not
			' the one tested above.
			PD_ContoCp = IdContoRiLeggi(PD_ContattoCp)
			SIDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
		End If
		
		If Not IsNt(PD_ContoCp) Then
			'1223 inizio 27/11/2012
			'ho corretto un errore che si verificava
			'nel cambiare selezionando prima non usabadge
			'e dopo usabadge

			If Not F_UsaBadge(PD_ContoCp) And Not F_UsaContatto(PD_ContoCp) Then
				
				PD_ContattoCp = Nothing
				P_BadgeOri = ""
				SIDcContatto.Text = ""
			End If
			'1223 fine 27/11/2012
		End If
		
	End Sub
End Class
