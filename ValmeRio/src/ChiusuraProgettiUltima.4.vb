' Drives the account and project pickers of this closing form. Choosing a project in DCProgettoL
' loads its report dates into DCInterim and calls CaricaCredito, and a date picked there becomes
' DataChiusura. The account combos filled by CaricaDcBitem store their choice in the matching
' C_Conto field. Their Enter handlers send focus back to DCProgettoL while C_Progetto is unset, so
' a project must come before accounts. Values reach IdContoLeggi through the shared
' Variabile_passaggio fields.
Option Strict Off
Option Explicit On

imports VB = Microsoft.VisualBasic
Partial Friend Class ChiusuraProgettiUltima
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Commits the picked account to C_ContoOng and shows its label. A blank QuotaOng is prefilled
	''' from F_FondoData at the DataChiusura date, and focus then moves on to Command1.
	''' </summary>
	Private Sub DCBitemOng_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBitemOng.SelectionChangeCommitted
		If DCBitemOng.SelectedValue Is Nothing Then Exit Sub
		C_ContoOng = DCBitemOng.SelectedValue
		DCBitemOng.Text = DCBitemOng.GetItemText(DCBitemOng.SelectedItem)
		If IsNt(QuotaOng.Text) Then
			' CDate throws if DataChiusura.Text is not a date, so this depends on a closing date
			' having been set first, normally through DCInterim.
			QuotaOng.Text = F_FondoData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoOng)
		End If
		
		If Not IsNt(C_ContoOng) Then
			Variabile_passaggio = C_ContoOng
			' Redisplays the account as "nomeconto contoreport", the order CaricaValore reads
			' back. This can differ from the list label when Option10 is checked.
			DCBitemOng.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoOng)
			If Not IsNt(C_ContoOng) Then
				Command1.Focus()
			End If
		End If
	End Sub
	
	Private Sub DCBitemOng_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBitemOng.Enter
		' Without a project, focus is sent away at once. Otherwise an empty C_ContoOng gets the
		' default from Id_PatrApportoONG, and its name is selected so typing replaces it.
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
		Else
			If IsNt(C_ContoOng) Then
				C_ContoOng = Id_PatrApportoONG()
			End If
			DCBitemOng.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoOng)
			With DCBItemPL
				DCBitemOng.Select(0, Len(DCBitemOng.Text))
			End With
		End If
	End Sub
	
	Private Sub DCBitemOng_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBitemOng.KeyPress
		' Enter (character 13) skips ahead to QuotaOng without committing anything.
		If Asc(e.KeyChar) = 13 Then
			QuotaOng.Focus()
		End If
	End Sub
	''' <summary>
	''' Builds one account query and binds it to all five account combos, then restores each combo's
	''' text from its stored C_Conto field.
	''' </summary>
	Private Sub CaricaDcBitem()
		
		Stringa = ".0"
		' Option10 sets the label order. Checked gives "ContoReport NomeConto"; unchecked gives
		' "NomeConto ContoReport". The list is sorted by that same label.
		If Me.Option10.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " WHERE "
			' With Stringa ".0" the clause reads not (ContoReport Like '%.0'). For example, a
			' ContoReport of "12.0" is dropped and "12.1" is kept. The remaining rows must have
			' idmastro 3 outside groups starting "C.IV", or idmastro 2.
			sql = sql & vbCrLf & " not (ContoReport Like '%" & Stringa & "')"
			sql = sql & vbCrLf & " and ( "
			sql = sql & vbCrLf & " (conti.idmastro = 3 and not idgruppi like 'C.IV%') "
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " (conti.idmastro = 2 )"
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		Else
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " WHERE "
			sql = sql & vbCrLf & " not (ContoReport Like '%" & Stringa & "')"
			sql = sql & vbCrLf & " and ( "
			sql = sql & vbCrLf & " (conti.idmastro = 3 and not idgruppi like 'C.IV%') "
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " (conti.idmastro = 2 )"
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		
		CaricaCB(DCBItemPL, sql, "NomeConto", "idconto")
		CaricaCB(DCBItemD, sql, "NomeConto", "idconto")
		CaricaCB(DCBitemOng, sql, "NomeConto", "idconto")
		CaricaCB(DCBItemT, sql, "NomeConto", "idconto")
		CaricaCB(DcBitemAF, sql, "NomeConto", "idconto")
		' From here to the end of the sub, errors are ignored. A failed lookup leaves that combo's
		' text unchanged, and the controls below are still made visible and enabled.
		On Error Resume Next
		DCBItemPL.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoPL)
		DCBItemD.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDonor)
		DCBItemT.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoTerzi)
		DcBitemAF.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoAltriF)
		DCBitemOng.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoOng)
		
		DataComboD.Visible = True
		DataComboD.Enabled = True
		
		DCBItemPL.Visible = True
		DCBItemPL.Enabled = True
		DCBItemT.Visible = True
		DCBItemT.Enabled = True
		DcBitemAF.Visible = True
		DcBitemAF.Enabled = True
		
		DCBitemOng.Visible = True
		DCBitemOng.Enabled = True
	End Sub
	
	
	''' <summary>
	''' Same pattern as the ONG combo, but after committing it looks up the linked account and calls
	''' IdContoLeggi. If that returns false, C_ContattoTerzi is cleared and focus goes to QuotaPl.
	''' Otherwise DataComboPl is shown and focused.
	''' </summary>
	Private Sub DCBItemPl_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItemPL.SelectionChangeCommitted
		If DCBItemPL.SelectedValue Is Nothing Then Exit Sub
		C_ContoPL = DCBItemPL.SelectedValue
		DCBItemPL.Text = DCBItemPL.GetItemText(DCBItemPL.SelectedItem)
		If IsNt(QuotaTerzi.Text) Then
			QuotaTerzi.Text = F_FondoData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoTerzi)
		End If
		If Not IsNt(C_ContoPL) Then
			Variabile_passaggio = C_ContoPL
			' The account and its Conto_Collegato result are placed in the shared
			' Variabile_passaggio fields that IdContoLeggi receives, so they must be set just
			' before the call.
			Variabile_passaggio1 = Conto_Collegato(C_ContoPL)
			If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
				C_ContattoTerzi = 0
				QuotaPl.Focus()
				Exit Sub
			End If
			DataComboPl.Visible = True
			DataComboPl.Enabled = True
			DataComboPl.Focus()
		End If
	End Sub
	Private Sub DCBItemPl_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItemPL.Enter
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
		Else
			If IsNt(C_ContoPL) Then
				C_ContoPL = Id_PatrApportoCParte()
			End If
			DCBItemPL.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoPL)
			With DCBItemPL
				DCBItemPL.Select(0, Len(DCBItemPL.Text))
			End With
		End If
	End Sub
	
	''' <summary>
	''' Enter repeats the commit check for the current C_ContoPL. With no account set, it goes
	''' straight to DataComboPl.
	''' </summary>
	Private Sub DCBItem1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemPL.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNt(C_ContoPL) Then
				DCBItemPL.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoPL)
				Variabile_passaggio = C_ContoPL
				Variabile_passaggio1 = Conto_Collegato(C_ContoPL)
				If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
					C_ContattoTerzi = 0
					QuotaPl.Focus()
					Exit Sub
				End If
				DataComboPl.Visible = True
				DataComboPl.Enabled = True
				DataComboPl.Focus()
			Else
				DataComboPl.Visible = True
				DataComboPl.Enabled = True
				DataComboPl.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Same pattern as the PL combo, except the quota comes from F_IntroitiData and a false
	''' IdContoLeggi clears C_ContattoDonor.
	''' </summary>
	Private Sub DCBItemD_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItemD.SelectionChangeCommitted
		If DCBItemD.SelectedValue Is Nothing Then Exit Sub
		C_ContoDonor = DCBItemD.SelectedValue
		DCBItemD.Text = DCBItemD.GetItemText(DCBItemD.SelectedItem)
		If IsNt(QuotaDonor.Text) Then
			QuotaDonor.Text = F_IntroitiData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoDonor)
		End If
		If Not IsNt(C_ContoDonor) Then
			Variabile_passaggio = C_ContoDonor
			Variabile_passaggio1 = Conto_Collegato(C_ContoDonor)
			If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
				C_ContattoDonor = 0
				QuotaDonor.Focus()
				Exit Sub
			End If
			DataComboD.Visible = True
			DataComboD.Enabled = True
			DataComboD.Focus()
		End If
	End Sub
	''' <summary>
	''' The default donor account comes from Id_PatrApportoDonor when none is set yet.
	''' </summary>
	Private Sub DCBItemD_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItemD.Enter
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
		Else
			If IsNt(C_ContoDonor) Then
				C_ContoDonor = Id_PatrApportoDonor()
			End If
			DCBItemD.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDonor)
			With DCBItemD
				DCBItemD.Select(0, Len(.Text))
			End With
		End If
	End Sub
	
	''' <summary>
	''' Enter does nothing when no donor account is set. On success DataComboD is only focused,
	''' relying on CaricaDcBitem having already made it visible.
	''' </summary>
	Private Sub DCBItemD_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemD.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNt(C_ContoDonor) Then
				Variabile_passaggio = C_ContoDonor
				Variabile_passaggio1 = Conto_Collegato(C_ContoDonor)
				If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
					C_ContattoDonor = 0
					QuotaDonor.Focus()
					Exit Sub
				End If
				DataComboD.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' A committed period whose text parses as a date becomes the closing date. Because of On Error
	''' Resume Next, a failing assignment or focus call is skipped silently.
	''' </summary>
	Private Sub DCInterim_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCInterim.SelectionChangeCommitted
		
		If DCInterim.SelectedValue Is Nothing Then Exit Sub
		On Error Resume Next
		If IsDate(DCInterim.Text) Then
			DataChiusura.Text = DCInterim.Text
			DataChiusura.Text = DCInterim.Text
			DataChiusura.Focus()
		End If
		
	End Sub
	
	Private Sub DCInterim_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCInterim.Enter
		With DCInterim
			DCInterim.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DCInterim_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCInterim.KeyPress
		If Asc(e.KeyChar) = 13 Then
			' Enter with no project sends focus back to the project combo first.
			If IsNt(C_Progetto) Then
				DCProgettoL.Focus()
				Exit Sub
			End If
			
			On Error Resume Next
			If IsDate(DCInterim.Text) Then
				DataChiusura.Text = DCInterim.Text
				' ControllaDate receives the same date as both bounds, together with the project
				' and Id_SedeGlobale. On failure S_WrongDate is shown and focus stays in
				' DCInterim.
				If Not ControllaDate(CDate(DataChiusura.Text), CDate(DataChiusura.Text), C_Progetto, Id_SedeGlobale) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Exit Sub
				End If
				DataChiusura.Text = DCInterim.Text
				DataChiusura.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Stores the project id and shows its titolobreve. It then reloads report dates and
	''' CaricaCredito under a busy cursor and hands focus to DCInterim.
	''' </summary>
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCProgettoL.SelectionChangeCommitted
		
		If DCProgettoL.SelectedValue Is Nothing Then Exit Sub
		C_Progetto = DCProgettoL.SelectedValue
		DCProgettoL.Text = DCProgettoL.GetItemText(DCProgettoL.SelectedItem)
		If Not IsNt(C_Progetto) Then
			DCProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			If Not IsNt(C_Progetto) Then
				Me.Cursor = System.Windows.Forms.Cursors.AppStarting
				CaricaDate()
				CaricaCredito()
				
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End If
			
			DCInterim.Focus()
		End If
	End Sub
	''' <summary>
	''' Lists only projects whose AreaBilProgetti row has a CoFin that is neither NULL nor 0. An
	''' empty C_Progetto is set to 0 first, so CaricaValore always receives a number.
	''' </summary>
	Private Sub CaricaDcProgettiL()
		
		If IsNt(C_Progetto) Then
			C_Progetto = 0
		End If
		
		sql = "Select id,titolobreve from progetti "
		sql = sql & vbCrLf & " INNER JOIN AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto"
		sql = sql & vbCrLf & " WHERE(Not (AreaBilProgetti.CoFin Is NULL) And Not (AreaBilProgetti.CoFin = 0))"
		sql = sql & vbCrLf & " order by titolobreve"
		CaricaCB(DCProgettoL, sql, "TitoloBreve", "id")
		On Error Resume Next
		DCProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
	End Sub
	
	''' <summary>
	''' Lists the project's report dates in DCInterim (text IdData), as the other project closings do.
	''' </summary>
	Private Sub CaricaDate()
		' C_Progetto is concatenated into the SQL text. Only 'Report' rows of DateReport are
		' taken, in IdData order.
		sql = "SELECT Periodo, IdData FROM DateReport WHERE ID = " & C_Progetto & " AND KindOfReport = 'Report' ORDER BY IdData"
		CaricaCB(DCInterim, sql, "IdData", "Periodo")
		On Error Resume Next
		' Clearing the text after binding means no date appears chosen until the user picks one.
		DCInterim.Text = ""
	End Sub
	
	''' <summary>
	''' An empty project is reset to 0, and its title is selected so typing overwrites it.
	''' </summary>
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgettoL.Enter
		If IsNt(C_Progetto) Then
			C_Progetto = 0
		End If
		DCProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		With DCProgettoL
			DCProgettoL.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter reloads dates and credit for the current project without a new selection, then moves
	''' focus to DCInterim.
	''' </summary>
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgettoL.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNt(C_Progetto) Then
				Me.Cursor = System.Windows.Forms.Cursors.AppStarting
				CaricaDate()
				CaricaCredito()
				
				Me.Cursor = System.Windows.Forms.Cursors.Default
				DCInterim.Focus()
			End If
		End If
	End Sub
	
	
End Class
