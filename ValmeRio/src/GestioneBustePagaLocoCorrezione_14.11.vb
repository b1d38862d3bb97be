' Data-entry logic for a payroll correction form: pressing Enter in any of the amount boxes
' (Oneri1 to Oneri4, OneriOng0 to OneriOng4) normalises that box and the EmolumentoNetto box to
' two decimals, recalculates the total through totale_busta and moves focus to the next box. The
' Enter handlers of the OneriOng boxes select their whole text, so a typed amount replaces the old
' one. Focus runs OneriOng0, Oneri1, OneriOng1, Oneri2 and so on, and leaves the chain for
' DcContoCp at the first hidden Oneri box. CaricaParametri reads the budget of the current account
' into S_budget, and TraduciFormGestioneBustePagaLocoCorrezione sets the captions for the client
' language.
Option Strict Off
Option Explicit On

Partial Friend Class GestioneBustePagaLocoCorrezione_14
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Enter in Oneri1 commits its value, refreshes the total and passes focus to OneriOng1; other
	''' keys pass through untouched.
	''' </summary>
	Private Sub Oneri1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' 13 is the carriage return sent by the Enter key.
		If KeyAscii = 13 Then
			' Marking the key handled stops the text box from processing Enter itself, so no
			' character or beep reaches the control.
			eventArgs.Handled = True
			
			
			' IsNumeric is False for an empty box, so clearing the field and pressing Enter stores
			' "0,00" rather than leaving it blank.
			If IsNumeric(Oneri1.Text) = True Then
				' The text goes through the shared ImportoConVirgola variable and ControllaVirgola
				' before formatting, the same sequence every amount handler uses.
				ImportoConVirgola = Oneri1.Text
				ControllaVirgola(ImportoConVirgola)
				' FormatNumber keeps two decimals, so under a comma-decimal culture 12,5 is shown
				' as 12,50.
				Oneri1.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Oneri1.Text = "0,00"
			End If
			
			' EmolumentoNetto is re-formatted on every commit, and a non-numeric value is reset to
			' "0,00" just below, so totale_busta always reads numeric text from it.
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			
			' The total is recalculated only after both the edited box and EmolumentoNetto hold
			' formatted values.
			totale_busta()
			
			OneriOng1.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Same commit sequence as Oneri1; focus then goes to OneriOng2.
	''' </summary>
	Private Sub Oneri2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(Oneri2.Text) = True Then
				ImportoConVirgola = Oneri2.Text
				ControllaVirgola(ImportoConVirgola)
				Oneri2.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Oneri2.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			OneriOng2.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Same commit sequence as Oneri1; focus then goes to OneriOng3.
	''' </summary>
	Private Sub Oneri3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(Oneri3.Text) = True Then
				ImportoConVirgola = Oneri3.Text
				ControllaVirgola(ImportoConVirgola)
				Oneri3.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Oneri3.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			
			totale_busta()
			
			OneriOng3.Focus()
		End If
	End Sub
	
	
	
	''' <summary>
	''' Same commit sequence as Oneri1; focus then goes to OneriOng4, the last box of the chain.
	''' </summary>
	Private Sub Oneri4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(Oneri4.Text) = True Then
				ImportoConVirgola = Oneri4.Text
				ControllaVirgola(ImportoConVirgola)
				Oneri4.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Oneri4.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			OneriOng4.Focus()
		End If
		
	End Sub
	
	''' <summary>
	''' Selecting the full text on entry means the first keystroke overwrites the current amount;
	''' the four handlers below do the same for OneriOng1 to OneriOng4.
	''' </summary>
	Private Sub OneriOng0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng0.Enter
		With OneriOng0
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub OneriOng1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng1.Enter
		With OneriOng1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub OneriOng2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng2.Enter
		With OneriOng2
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub OneriOng3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng3.Enter
		With OneriOng3
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub OneriOng4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OneriOng4.Enter
		With OneriOng4
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Committing OneriOng0 works like the Oneri handlers, but the next stop depends on whether the
	''' following row is shown.
	''' </summary>
	Private Sub OneriOng0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng0.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(OneriOng0.Text) = True Then
				ImportoConVirgola = OneriOng0.Text
				ControllaVirgola(ImportoConVirgola)
				OneriOng0.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				OneriOng0.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			' A hidden Oneri1 means the remaining rows are not in use, so focus jumps straight to
			' DcContoCp instead of landing on an invisible control.
			If Oneri1.Visible = True Then
				Oneri1.Focus()
			Else
				DcContoCp.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Same as OneriOng0, with Oneri2 as the next stop when it is visible.
	''' </summary>
	Private Sub OneriOng1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(OneriOng1.Text) = True Then
				ImportoConVirgola = OneriOng1.Text
				ControllaVirgola(ImportoConVirgola)
				OneriOng1.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				OneriOng1.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			If Oneri2.Visible = True Then
				Oneri2.Focus()
			Else
				DcContoCp.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Same as OneriOng0, with Oneri3 as the next stop when it is visible.
	''' </summary>
	Private Sub OneriOng2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(OneriOng2.Text) = True Then
				ImportoConVirgola = OneriOng2.Text
				ControllaVirgola(ImportoConVirgola)
				OneriOng2.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				OneriOng2.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			If Oneri3.Visible = True Then
				Oneri3.Focus()
			Else
				DcContoCp.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Same as OneriOng0, with Oneri4 as the next stop when it is visible.
	''' </summary>
	Private Sub OneriOng3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(OneriOng3.Text) = True Then
				ImportoConVirgola = OneriOng3.Text
				ControllaVirgola(ImportoConVirgola)
				OneriOng3.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				OneriOng3.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			If Oneri4.Visible = True Then
				Oneri4.Focus()
			Else
				DcContoCp.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' OneriOng4 ends the chain, so after committing, focus always goes to DcContoCp.
	''' </summary>
	Private Sub OneriOng4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OneriOng4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			
			If IsNumeric(OneriOng4.Text) = True Then
				ImportoConVirgola = OneriOng4.Text
				ControllaVirgola(ImportoConVirgola)
				OneriOng4.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				OneriOng4.Text = "0,00"
			End If
			
			If IsNumeric(EmolumentoNetto.Text) = True Then
				EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
			End If
			If IsNumeric(EmolumentoNetto.Text) = False Then EmolumentoNetto.Text = "0,00"
			
			
			totale_busta()
			
			DcContoCp.Focus()
		End If
	End Sub
	
	
	''' <summary>
	''' Reads the Conti row for the account id in Cd_conto and shows its budget in S_budget; when no
	''' row matches, S_budget keeps its previous text.
	''' </summary>
	Private Sub CaricaParametri()
		' When IsNt reports True for C_Conto the routine returns before touching the database or
		' S_budget.
		If IsNt(C_Conto) = True Then Exit Sub
		
		TblInput = "select * from Conti where idconto = "
		' Str turns the numeric id into text and puts a leading space before non-negative values,
		' which the SQL parser ignores, so id 57 gives "... idconto =  57".
		TblInput = TblInput & Str(Cd_conto)
		
		' The handler covers the Open and every field read below.
		On Error GoTo erroreinserimen
		' The shared recordset rrcd0 is opened and closed within this routine, so it must be
		' closed on entry and is closed again before returning.
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF = False Then
			' S_budget is zeroed for any found account, so only rows with Idmastro equal to 4 show
			' a non-zero budget.
			S_budget.Text = 0
			If rrcd0.Fields("Idmastro").Value = 4 Then
				Dim s_budgetTmp As Double
				s_budgetTmp = 0
				' Null budget columns count as zero: FirstBudget 1000 with Revisions Null gives
				' 1000,00, and with Revisions 250 it gives 1250,00.
				If IsDBNull(rrcd0.Fields("FirstBudget").Value) = False Then s_budgetTmp = rrcd0.Fields("FirstBudget").Value
				If IsDBNull(rrcd0.Fields("Revisions").Value) = False Then s_budgetTmp = s_budgetTmp + rrcd0.Fields("Revisions").Value
				S_budget.Text = FormatNumber(s_budgetTmp, 2)
			End If
		End If
		rrcd0.Close()
		
		' Exit Sub keeps the normal path from falling into the error label.
		Exit Sub
erroreinserimen: 
		' After the message box, Resume Next continues with the statement after the one that
		' raised the error.
		MsgBox(Err.Description)
		Resume Next
	End Sub
	
	''' <summary>
	''' Sets the caption of each frame and label according to Id_LinguaClient.
	''' </summary>
	Private Sub TraduciFormGestioneBustePagaLocoCorrezione()
		' Every assignment is attempted; one that raises an error is skipped and the following
		' captions are still set.
		On Error Resume Next
		' The comparison is case-sensitive against the codes EN, ES, PO and FR.
		Select Case Id_LinguaClient
			Case "EN"
				
				Frame1.Text = "Amount"
				Frame3.Text = "Payment"
				Label1.Text = "Local Staff"
				Label10.Text = "Payments"
				Label11.Text = "Staff"
				Label12.Text = "Budget Item"
				Label13.Text = "Amount"
				Label14.Text = "Currency"
				Label15.Text = "Budget"
				Label16.Text = "Balance until now"
				Label17.Text = "From"
				Label18.Text = "Balance"
				Label19.Text = "Description"
				Label2.Text = "Clear filters"
				Label20.Text = "On charge to"
				Label21.Text = "Staff"
				Label22.Text = "Ref. Nr."
				Label23.Text = "Pr.Nt."
				Label24.Text = "Currency"
				Label25.Text = "Total expenses"
				Label26.Text = "Amount"
				Label28.Text = "Project A ----> Z"
				Label29.Text = "Digits - B.Items"
				Label3.Text = "Debit or Credit"
				Label30.Text = "Branch"
				Label31.Text = "Local Charges"
				Label34.Text = "Total debit"
				Label35.Text = "Record no."
				Label36.Text = "Local Staff"
				Label37.Text = "Report Date"
				Label38.Text = "Project"
				Label4.Text = "Date"
				Label5.Text = "Report"
				Label6.Text = "Payment Rec. Nr."
				Label7.Text = "Date"
				Label8.Text = "Description"
				Label9.Text = "NGO"
				Label99.Text = "NGO"
				LabelSa.Text = "Field"
				
			Case "ES"
				
				Frame1.Text = "Quantia"
				Frame3.Text = "Pagamento"
				Label1.Text = "Personal Local"
				Label10.Text = "Pagamentos"
				Label11.Text = "Funcionários"
				Label12.Text = "Itens de orçamento"
				Label13.Text = "Importe"
				Label14.Text = "Moeda"
				Label15.Text = "Presupuesto"
				Label16.Text = "Equilíbrio até agora"
				Label17.Text = "De"
				Label18.Text = "Equilíbrio"
				Label19.Text = "Descripción"
				Label2.Text = "Limpiar Filtros"
				Label20.Text = "A cargo de"
				Label21.Text = "Funcionários"
				Label22.Text = "Ref. Nº."
				Label23.Text = "Pr.Nt."
				Label24.Text = "Moeda"
				Label25.Text = "Gastos totales"
				Label26.Text = "Quantia"
				Label28.Text = "Proyecto A ----> Z"
				Label29.Text = "Dígitos - B.Itens"
				Label3.Text = "Débito ou Crédito"
				Label30.Text = "Rama Principal"
				Label31.Text = "Cargos Locales"
				Label34.Text = "Débito total"
				Label35.Text = "Registro N."
				Label36.Text = "Personal Local"
				Label37.Text = "Fecha del informe"
				Label38.Text = "Proyecto"
				Label4.Text = "Fecha"
				Label5.Text = "Informe"
				Label6.Text = "Pagamento Rec. Nº."
				Label7.Text = "Fecha"
				Label8.Text = "Descripción"
				Label9.Text = "Ong"
				Label99.Text = "Ong"
				
				LabelSa.Text = "Rama Adm."
				
			Case "PO"
				
				Frame1.Text = "Cantidad"
				Frame3.Text = "Pago"
				Label1.Text = "Staff local"
				Label10.Text = "Pagos"
				Label11.Text = "Personal"
				Label12.Text = "Artículos presupuestarios"
				Label13.Text = "Valor"
				Label14.Text = "Divisa"
				Label15.Text = "Orçamento"
				Label16.Text = "Saldo hasta ahora"
				Label17.Text = "De"
				Label18.Text = "Balance"
				Label19.Text = "Descrição"
				Label2.Text = "Limpar filtros"
				Label20.Text = "Um monte"
				Label21.Text = "Personal"
				Label22.Text = "Ref. Nº"
				Label23.Text = "Pr.Nt."
				Label24.Text = "Moeda"
				Label25.Text = "Despesas totais"
				Label26.Text = "Cantidad"
				Label28.Text = "Projeto A ----> Z"
				Label29.Text = "Dígitos - B.Artículos"
				Label3.Text = "Débito o crédito"
				Label30.Text = "Filial Comp."
				Label31.Text = "Tarifas locales"
				Label34.Text = "Débito total"
				Label35.Text = "Registro Nr."
				Label36.Text = "Staff local"
				Label37.Text = "Data do relatório"
				Label38.Text = "Projeto"
				Label4.Text = "Data"
				Label5.Text = "Relatório"
				Label6.Text = "Rec. de pago. Nro."
				Label7.Text = "Data"
				Label8.Text = "Descrição"
				Label9.Text = "Ong"
				Label99.Text = "Ong"
				
				LabelSa.Text = "Filial debitado"
				
			Case "FR"
				
				Frame1.Text = "Montant"
				Frame3.Text = "Paiement"
				Label1.Text = "Personnel local"
				Label10.Text = "Paiements"
				Label11.Text = "Personnel"
				Label12.Text = "Postes budgétaires"
				Label13.Text = "Montant"
				Label14.Text = "Devise"
				Label15.Text = "Budget"
				Label16.Text = "Solde jusqu'à présent"
				Label17.Text = "Depuis"
				Label18.Text = "Équilibre"
				Label19.Text = "Description"
				Label2.Text = "Effacer les filtres"
				Label20.Text = "Une charge"
				Label21.Text = "Personnel"
				Label22.Text = "Réf. N°"
				Label23.Text = "Pr.Nt."
				Label24.Text = "Devise"
				Label25.Text = "Dépenses totales"
				Label26.Text = "Montant"
				Label28.Text = "Projet A ----> Z"
				Label29.Text = "Chiffres - B.Items"
				Label3.Text = "Débit ou crédit"
				Label30.Text = "Branche Compétence"
				Label31.Text = "Taxes locales"
				Label34.Text = "Débit total"
				Label35.Text = "Enregistrez Nr."
				Label36.Text = "Personnel local"
				Label37.Text = "Date du compte rendu"
				Label38.Text = "Projet"
				Label4.Text = "Date"
				Label5.Text = "Rapport"
				Label6.Text = "Rec. de paiement. N°"
				Label7.Text = "Date"
				Label8.Text = "Description"
				Label9.Text = "Ong"
				Label99.Text = "Ong"
				
				LabelSa.Text = "Branche Adm"
				
			' Any other code, including an empty one, gets the Italian captions.
			Case Else
				
				Frame1.Text = "Importo"
				Frame3.Text = "Pagamento"
				Label1.Text = "Local Staff"
				Label10.Text = "Pagamenti"
				Label11.Text = "Staff"
				Label12.Text = "Budget Item"
				Label13.Text = "Importo"
				Label14.Text = "Valuta"
				Label15.Text = "Budget"
				Label16.Text = "Saldi attuali"
				Label17.Text = "Da"
				Label18.Text = "Saldi"
				Label19.Text = "Descrizione"
				Label2.Text = "Elimina Filtri"
				Label20.Text = "A carico di"
				Label21.Text = "Staff"
				Label22.Text = "Ref. Nr."
				Label23.Text = "PR. Nt."
				Label24.Text = "Valuta"
				Label25.Text = "Totale spese"
				Label26.Text = "Importo"
				Label28.Text = "Progetto A---->Z"
				Label29.Text = "Digit B.Items"
				Label3.Text = "Dare o Avere"
				Label30.Text = "Sede Competenza"
				Label31.Text = "Oneri Locali"
				Label34.Text = "Totale dare"
				Label35.Text = "Record Nr."
				Label36.Text = "Local Staff"
				Label37.Text = "Data Report"
				Label38.Text = "Progetto"
				Label4.Text = "Data"
				Label5.Text = "Report"
				Label6.Text = "Pagam.Rec. Nr."
				Label7.Text = "Data"
				Label8.Text = "Description"
				Label9.Text = "Ong"
				Label99.Text = "Ong"
				
				LabelSa.Text = "Sede Amministrativa"
				
		End Select
	End Sub
End Class
