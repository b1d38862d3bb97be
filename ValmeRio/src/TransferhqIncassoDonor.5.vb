' Loads this form's account combo from the database and translates its labels into the client
' language. Carica_Conti builds one SQL query from a report-code filter, the StringaFinCashItalia
' conditions and an optional extra account, then fills DCBItem2 and preselects C_contobanca.
' ComboLingua is filled with EN, ES and IT when it gains focus. Choosing a non-empty value, or
' pressing Enter or Tab, hides it and calls TraduciFormTransferhqIncassoDonor.
Option Strict Off
Option Explicit On
Partial Friend Class TransferhqIncassoDonor
	Inherits System.Windows.Forms.Form

	Private Sub Carica_Conti()
		
		' The filter drops accounts whose report code ends in ".0" or ".00": "4.0" and "4.00" are
		' dropped, while "4.01" and "4.10" are kept.
		ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
		
		TblInput = "select "
		TblInput = TblInput & " conti.IdConto, "
		' The display text is the account name, a space and the report code. The same expression
		' is used in ORDER BY and in the lookup at the end, so the preselected text matches a
		' combo entry.
		TblInput = TblInput & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
		
		TblInput = TblInput & " from conti "
		
		TblInput = TblInput & " where "
		
		' The parenthesis groups the StringaFinCashItalia conditions with the optional extra
		' account. The report-code filter appended after it then applies to both.
		TblInput = TblInput & "( "
		
		TblInput = TblInput & StringaFinCashItalia()
		
		' The F_ContoInvii account is added as an alternative match only when it is not Nothing.
		If IsNothing.IsNt(F_ContoInvii()) = False Then TblInput = TblInput & " or conti.idconto = " & F_ContoInvii()
		
		TblInput = TblInput & ")  " & ApriDbSede.Stringa
		
		TblInput = TblInput & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
		
		' The alias nomeconto supplies the display column and idconto supplies the value.
		Call CaricaCB(DCBItem2, TblInput, "NomeConto", "idconto")
		
		'UPGRADE_WARNING: in caso di errore, la clausola On Error Resume Next impedisce la segnalazione degli errori. Fare clic qui > 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="BE5EB7D6-A060-41E8-B672-1AE8AE712DE7"'
		On Error Resume Next
		
		' The account is preselected by its display text. With On Error Resume Next, a failed
		' lookup leaves the combo's text as it was.
		If IsNothing.IsNt(C_contobanca) = False Then DCBItem2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
		
	End Sub
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		' An empty selection does nothing, so clearing the items on Enter does not trigger a
		' translation.
		If ComboLingua.Text = "" Then Exit Sub
		
		' The combo is hidden once a language is picked, before the labels are rewritten.
		ComboLingua.Visible = False
		Call TraduciFormTransferhqIncassoDonor()
		
	End Sub
	
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		
		'UPGRADE_WARNING: in caso di errore, la clausola On Error Resume Next impedisce la segnalazione degli errori. Fare clic qui > 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="BE5EB7D6-A060-41E8-B672-1AE8AE712DE7"'
		On Error Resume Next
		
		With ComboLingua
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With 
		' The combo starts with F_Lingua(""); selecting all its text lets typing replace it.
		ComboLingua.Text = F_Lingua("")
		
		With ComboLingua
			.Select(0, Len(.Text))
		End With 
		
	End Sub
	
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) and Tab (9) confirm a typed value, as a selection change does.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				Call TraduciFormTransferhqIncassoDonor()
			End If
		End If
		
		' KeyAscii is never changed here, so the key passes through unchanged and is only marked
		' handled when it is 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub TraduciFormTransferhqIncassoDonor()
		
		'UPGRADE_WARNING: in caso di errore, la clausola On Error Resume Next impedisce la segnalazione degli errori. Fare clic qui > 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="BE5EB7D6-A060-41E8-B672-1AE8AE712DE7"'
		On Error Resume Next
		' The labels are chosen by Id_LinguaClient, not by the combo's text. Any value other than
		' EN, ES, PO or FR gets the Italian labels.
		Select Case Id_LinguaClient
			Case "EN"
				Label1.Text = "Date"
				Label11.Text = "Transaction No"
				Label13.Text = "Account to be credited"
				Label18.Text = "Currency"
				Label19.Text = "Rate"
				Label2.Text = "Project"
				
				Label21.Text = "Cashed Donor"
				Label22.Text = "Branch"
				Label24.Text = "Field"
				Label3.Text = "Installment received"
				Label4.Text = "Transaction No"
				Label5.Text = "Donor"
				Label7.Text = "€ cashed"
				Label8.Text = "Net received"
				Label9.Text = "Description"
				
			Case "ES"
				Label1.Text = "Fecha"
				Label11.Text = "Número de transacción"
				Label13.Text = "Cuenta C/partida"
				Label18.Text = "Moneda"
				Label19.Text = "Tarifa"
				Label2.Text = "Proyecto"
				
				Label21.Text = "Cobrado Donantes"
				Label22.Text = "Rama Principal"
				Label24.Text = "Rama Adm."
				Label3.Text = "Cuota recibido"
				Label4.Text = "Número de transacción"
				Label5.Text = "Donante"
				Label7.Text = "€ cobrado"
				Label8.Text = "Neta recibida"
				Label9.Text = "Descripción"
				
			Case "PO"
				Label1.Text = "Data"
				Label11.Text = "Transação Não"
				Label13.Text = "Conta a ser creditada"
				Label18.Text = "Moeda"
				Label19.Text = "Taxa"
				Label2.Text = "Projeto"
				
				Label21.Text = "Doador - sacado"
				Label22.Text = "Filial Comp."
				Label24.Text = "Filial debitado"
				Label3.Text = "Recebidos"
				Label4.Text = "Transação Não"
				Label5.Text = "Doador"
				Label7.Text = "€ descontou"
				Label8.Text = "Líquido recebido"
				Label9.Text = "Descrição"
				
			Case "FR"
				Label1.Text = "Date"
				Label11.Text = "Numéro de transaction"
				Label13.Text = "Compte à créditer"
				Label18.Text = "Devise"
				Label19.Text = "Taux"
				Label2.Text = "Projet"
				
				Label21.Text = "Donateurs Collection de tr"
				Label22.Text = "Branche Compétence"
				Label24.Text = "Branche Adm"
				Label3.Text = "Done reçus"
				Label4.Text = "Numéro de transaction"
				Label5.Text = "Donateur"
				Label7.Text = "€ encaissé"
				Label8.Text = "Net reçu"
				Label9.Text = "Description"
				
			Case Else
				Label1.Text = "Data"
				Label11.Text = "N° transazione"
				Label13.Text = "Conto da accreditare"
				Label18.Text = "Valuta"
				Label19.Text = "Tasso"
				Label2.Text = "Progetto"
				
				Label21.Text = "Incasso Donor"
				Label22.Text = "Sede Competenza"
				Label24.Text = "Sede Amministrativa"
				Label3.Text = "Finanziamenti ricevuti"
				Label4.Text = "N° transazione"
				Label5.Text = "Donor"
				Label7.Text = "€ incassati"
				Label8.Text = "Netto ricevuto"
				Label9.Text = "Descrizione"
				
		End Select
		
	End Sub
End Class
