' Handles entry and editing of the detail rows of an employee payslip. Selecting a grid row loads
' its account, amount, description, reference and project into the input controls. Pressing Enter
' or Tab in the reference field saves the row and readies the form for the next one. Choosing a
' project checks the payslip dates, reloads the account list and sets the sites. The methods share
' form-level state, chiefly C_ProgettoRendiconto, Cd_conto and C_Valuta, which CaricaConti reads
' to build the account query, so that state must be set before the list is reloaded.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Gestionebustepagadipendentiinserimento_14
	Inherits System.Windows.Forms.Form
	Private Sub Visualizza_dettaglio()
		
		' Errors from the grid and cell reads below are skipped and the next statement runs, so a
		' row with missing columns still loads whatever fields it can.
		On Error Resume Next
		
		Id_busta_dettaglio = 0
		' When this check on the row count reports true, the method leaves with Id_busta_dettaglio
		' at 0, so no row is considered selected.
		If IsNt(DataGrid1.Rows.Count) = True Then
			Exit Sub
		Else
			Id_busta_dettaglio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
		End If
		' The account list is rebuilt using the project already held, before this row's account
		' and project are read.
		CaricaConti()
		Dim condizione As String = ""
		
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto1").Value) = False Then
			C_spese = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto1").Value
		End If
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value) = False Then
			cd_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
			Dim idprogetto As Double
			idprogetto = Funzioni_base.Progetto_Collegato(cd_conto)
			' Only a linked project id above 10000001 replaces the current project; 10000001 is
			' the project id whose accounts CaricaConti lists alongside any project's own.
			If idprogetto > 10000001 Then
				C_ProgettoRendiconto = idprogetto
			End If
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", cd_conto)
		End If
		
		C_Donor = 0
		
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value) = False Then
			
			Eurodepositi.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value, 2)
			
		End If
		
		
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value) = False Then
			
			DataCombo2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value
			
		End If
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Ref_Nr").Value) = False Then
			
			Ref_Nr.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Ref_Nr").Value
			
		End If
		
		' With no project yet, the row's idprogetto is taken as is; otherwise it must exceed
		' 10000001. Example: if the account gave 10000050, a row value of 10000001 keeps 10000050,
		' while a row value of 10000060 replaces it.
		If IsNt(C_ProgettoRendiconto) = True Then
			
			C_ProgettoRendiconto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
			
		Else
			If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value > 10000001 Then
				C_ProgettoRendiconto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
			End If
		End If
		
	End Sub
	''' <summary>
	''' Called after a successful save to reset the currency to 1001 and re-enable the four detail
	''' entry controls.
	''' </summary>
	Private Sub Prepara_inserimento()
		C_Valuta = 1001
		DCBItem.Enabled = True
		DataCombo2.Enabled = True
		Eurodepositi.Enabled = True
		Ref_Nr.Enabled = True
	End Sub
	''' <summary>
	''' Resets the whole payslip form to defaults, then recomputes every derived total from those
	''' defaults.
	''' </summary>
	Private Sub Azzera()
		ArrContoIrpef3 = Nothing
		ArrContoIrpef4 = Nothing
		ArrContoIrpef5 = Nothing
		ArrContoIrpef6 = Nothing
		ArrContoIrpef7 = Nothing
		' Slots 0 to 2 are not cleared above, so these combos still show the accounts those slots
		' hold.
		DCIrpef0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef0)
		DCIrpef1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef1)
		DCIrpef2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef2)
		DCIrpef3.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef3)
		DCIrpef4.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef4)
		DCIrpef5.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef5)
		DCIrpef6.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef6)
		DCIrpef7.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef7)
		IrpefNetta.Text = "0,00"
		ImpIrpef7.Text = "0,00"
		ImpIrpef6.Text = "0,00"
		ImpIrpef5.Text = "0,00"
		ImpIrpef4.Text = "0,00"
		ImpIrpef3.Text = "0,00"
		ImpIrpef2.Text = "0,00"
		ImpIrpef1.Text = "0,00"
		ImpIrpef0.Text = "0,00"
		memorizzaId = 0
		Errore_Dati = False
		
		C_Contatto = Nothing
		DataCombo1.Text = ""
		Combo1.Text = "Debito"
		
		C_Donor = Nothing
		QuotaInail.Text = "0,3333"
		QuotaInps.Text = "0,3333"
		' Like with no wildcards matches only the whole lower-cased name, so "emergency" matches
		' but "emergency italia" does not; a match sets both shares to 1,0000 instead of 0,3333.
		If LCase(ApriDbSede.Nome_Azienda) Like "emergency" Or LCase(ApriDbSede.Nome_Azienda) Like "fondazione" Then
			QuotaInail.Text = "1,0000"
			QuotaInps.Text = "1,0000"
		End If
		ImponibileInps.Text = "0,00"
		ImponibileInail.Text = "0,00"
		AlInail.Text = "0,000"
		AlInps.Text = "0,00"
		InailTotale.Text = "0,00"
		ArrAttuale.Text = "0,00"
		ArrPrecedente.Text = "0,00"
		DCBItem.Text = ""
		DcProgetto.Text = ""
		ComboSede.Text = ""
		C_Valuta = 1001
		
		NrPr.Text = ""
		Combo4.Text = "Euro"
		InpsDipendente.Text = "0"
		InpsTotale.Text = "0,00"
		AltriFondiDatore.Text = "0,00"
		AltriFondiDipendente.Text = "0"
		TotaleAltriFondi.Text = "0,00"
		InpsTotale.Text = "0"
		InailDipendente.Text = "0"
		InpsDatore.Text = "0"
		InailDatore.Text = "0"
		InailTotale.Text = "0"
		IrpefNetta.Text = "0,00"
		Acconti.Text = "0"
		AltreTrattenute.Text = "0"
		NettoInBusta.Text = "0"
		EmolumentoNetto.Text = "0"
		
		NumeroTransazione.Text = ""
		
		C_Contatto = 0
		C_ProgettoRendiconto = 0
		Id_busta_dettaglio = 0
		' These guards change only fields that are not numeric; TotaleImponibile and
		' Emolumentolordo are not reset above, so they keep any valid previous value.
		If Not IsNumeric(TotaleImponibile.Text) Then TotaleImponibile.Text = "0,00"
		If Not IsNumeric(Emolumentolordo.Text) Then Emolumentolordo.Text = "0,00"
		If Not IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = "0,00"
		If Not IsNumeric(InailDipendente.Text) Then InailDipendente.Text = "0,00"
		If Not IsNumeric(InpsDatore.Text) Then InpsDatore.Text = "0,00"
		If Not IsNumeric(InailDatore.Text) Then InailDatore.Text = "0,00"
		If Not IsNumeric(IrpefNetta.Text) Then IrpefNetta.Text = "0,00"
		If Not IsNumeric(Acconti.Text) Then Acconti.Text = "0,00"
		If Not IsNumeric(AltreTrattenute.Text) Then AltreTrattenute.Text = "0,00"
		' C_ProgettoRendiconto was just set to 0, so the project combo shows the lookup for id 0.
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
		' The recalculation order matters: clear the detail, total the emoluments, load the
		' temporary IRPEF data, compute IRPEF, then total the payslip from those results.
		Azzera_dettaglio()
		St_TotaleEmolumento()
		CaricaIrpefTemp()
		Calcola_irpef()
		Totale_busta()
		' Error skipping starts only here, so errors raised by the calls above reach the caller
		' and only the resize is protected.
		On Error Resume Next
		Ridimensiona_dettaglio()
	End Sub
	''' <summary>
	''' Enter (13) or Tab (9) commits the detail row; Handled stops the key from reaching the text
	''' box.
	''' </summary>
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' The reference is cut to 50 characters before saving.
			If Len(Ref_Nr.Text) > 50 Then Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
			' Errore is cleared so that the test after the save sees only what this save left.
			Errore = False
			
			Salvataggio_dettaglio()
			
			' Only on success is the detail cleared and re-prepared; on failure the entered values
			' stay so they can be corrected, and focus goes back to the account in both cases.
			If Errore = False Then
				Azzera_dettaglio()
				Prepara_inserimento()
				DCBItem.Enabled = True
				DCBItem.Focus()
			Else
				
				DCBItem.Enabled = True
				DCBItem.Focus()
			End If
			
		End If
	End Sub
	''' <summary>
	''' Applies the same 50-character limit when focus leaves the field without Enter or Tab.
	''' </summary>
	Private Sub Ref_Nr_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Leave
		On Error Resume Next
		If Len(Ref_Nr.Text) > 50 Then
			Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
		End If
		
	End Sub
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		' A committed change with no selected value leaves the project state unchanged.
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		C_ProgettoRendiconto = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		On Error Resume Next
		If IsNt(C_ProgettoRendiconto) = False Then
			' The payslip date is passed as both the start and end of the range; on failure the
			' project text is cleared and focus goes back to the date.
			If Funzioni_datadefinitiva.ControllaDate(CDate(Databusta.Text), CDate(Databusta.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DcProgetto.Text = ""
				Databusta.Focus()
				Exit Sub
			End If
			' A failed validity check against the report date only warns; processing continues.
			If Funzioni_datadefinitiva.DataValiditaProgetto(CDate(Me.DataReport.Text), C_ProgettoRendiconto) = False Then
				MsgBox(S_NonElDate, MsgBoxStyle.Critical)
			End If
			' The account list is rebuilt because it depends on the newly chosen project.
			CaricaConti()
			' For projects above 10000001, the competence site comes from the project and the site
			' combo is highlighted; the admin site falls back to the global site when empty.
			If C_ProgettoRendiconto > 10000001 Then
				
				ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
				If IsNt(C_SedeCompetenza) = False Then
					If IsNt(C_SedeAmm) = True Then
						C_SedeAmm = Id_SedeGlobale
					End If
				End If
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
				' UsaSedeAmm decides whether the admin-site combo or the progressive-number field
				' gets focus next.
				If UsaSedeAmm() = True Then
					ComboSedeAmm.Focus()
				Else
					NrPr.Focus()
				End If
			Else
				' Otherwise the competence site is the current contact's site, or the global site
				' when the contact has none; nothing is loaded when no contact is set.
				Carica_Valuta()
				If IsNt(C_Contatto) = False Then
					rrcd0.Open("select idsede from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					If IsNt(rrcd0.Fields("idsede").Value) = False Then
						C_SedeCompetenza = rrcd0.Fields("idsede").Value
					Else
						C_SedeCompetenza = Id_SedeGlobale
					End If
					rrcd0.Close()
					
					If IsNt(C_SedeCompetenza) = False Then
						If IsNt(C_SedeAmm) = True Then
							C_SedeAmm = Id_SedeGlobale
						End If
					End If
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
					ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
					ComboSede.Enabled = True
					ComboSede.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub Carica_Valuta()
		C_Valuta = 1001
	End Sub
	''' <summary>
	''' Fills DCBItem with the accounts allowed for the chosen option button. Every branch excludes
	''' accounts listed in tipoanagrafica and accounts whose report code ends in ".0".
	''' </summary>
	Private Sub CaricaConti()
		' Option12 and the default branch list the project-10000001 accounts plus, when a project
		' is set, that project's accounts. Example: with project 10000050 they list accounts of
		' 10000001 or 10000050.
		If Option12.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = " & 10000001 & ") "
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T where t.idconto = conti.idconto)"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			If IsNt(C_ProgettoRendiconto) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " ("
				sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
				sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
				sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " )"
			End If
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		ElseIf Option10.Checked = True Then 'conto ordine
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(C_ProgettoRendiconto) = True Then
				sql = sql & vbCrLf & " " & 10000001
			Else
				sql = sql & C_ProgettoRendiconto
			End If
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		ElseIf Option11.Checked = True Then 'conto ordine
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNt(C_ProgettoRendiconto) = True Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & C_ProgettoRendiconto
			End If
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		Else
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = " & 10000001 & ") "
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			If IsNt(C_ProgettoRendiconto) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " ("
				sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
				sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
				sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " )"
			End If
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		' The list displays the NomeConto alias and keeps idconto as the value.
		CaricaCB(DCBItem, sql, "NomeConto", "idconto")
		' After rebinding, the text is restored to the current account; failures are skipped.
		On Error Resume Next
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
	End Sub
End Class
