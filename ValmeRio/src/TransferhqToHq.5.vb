' Fills the form's account pickers and handles contact and language selection for a transfer
' between offices. Each loader builds SQL in the shared TblInput string and hands it to CaricaCB,
' then uses CaricaValore to show the saved account's label. The DataCombo2 handlers record the
' chosen contact and move focus on to Command1. ControllaCambio sums PartitaDoppia rows to test
' whether the transfer account already holds money for a transaction. Choosing a language hides
' ComboLingua and retitles the labels according to Id_LinguaClient.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class TransferhqToHq
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' ComboLingua is the language picker; the labels below are the ones TraduciFormTransferhqToHq
	''' retitles.
	''' </summary>
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	
	''' <summary>
	''' Loads three pickers in turn: bank accounts into DCBanca1, expense accounts into DcSpese and
	''' the transfer account into DcTransfer. TblInput is rebuilt from scratch before each load.
	''' </summary>
	Private Sub Carica_Conti_C()
		' ApriDbSede.Stringa is shared state appended to the bank query below. It drops accounts
		' whose ContoReport ends in .0 or .00, so "1.00" is excluded while "1.05" is kept.
		ApriDbSede.Stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))"
		
		TblInput = "select "
		TblInput = TblInput & " conti.IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " where "
		TblInput = TblInput & "( "
		' The group condition from StringaIdGruppoCogeBanca is wrapped in parentheses, so the
		' appended AND filter applies to the whole condition.
		TblInput = TblInput & StringaIdGruppoCogeBanca("conti")
		TblInput = TblInput & ") "
		TblInput = TblInput & ApriDbSede.Stringa
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")
		' Resume Next stays active for the rest of the procedure, so a failed lookup or a failed
		' later CaricaCB call is skipped silently and leaves that picker as it was.
		On Error Resume Next
		If IsNt(C_ContoBanca_C) = False Then
			DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoBanca_C)
		End If
        
		'contocogetransferlocaleE CARICO I CONTI PER LE SPESE
		TblInput = "select "
		TblInput = TblInput & " IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " WHERE  "
		
		' Base branch: mastro 4 accounts of project 10000001 whose idchiave does not end in .0 or
		' .00.
		TblInput = TblInput & " ( conti.idmastro = 4"
		TblInput = TblInput & " and conti.idprogetto = 10000001"
		TblInput = TblInput & " and not conti.idchiave  like '%.0' and not conti.idchiave  like '%.00'"
		TblInput = TblInput & " ) "
		' A report project above 10000001 adds every account of that project whose contoreport
		' does not end in .0, whatever its mastro. For example, 10000005 adds all such accounts of
		' project 10000005.
		If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
			TblInput = TblInput & " or ("
			TblInput = TblInput & " conti.idprogetto = " & C_progetto_Crendiconto_C
			TblInput = TblInput & " and not conti.contoreport like '%.0'"
			TblInput = TblInput & " )"
		End If
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
		On Error Resume Next
		If IsNt(C_ContoSpese_C) = False Then
			DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
		End If
		
		ApriDbSede.Stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))"
		
		TblInput = "select "
		TblInput = TblInput & " conti.IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
		TblInput = TblInput & " conti.IdProgetto,"
		TblInput = TblInput & " conti.IdGruppoCoge,"
		TblInput = TblInput & " conti.IDTipoConto, "
		TblInput = TblInput & " conti.idmastro,  "
		TblInput = TblInput & " gruppicoge.budgetitem, "
		TblInput = TblInput & " conti.idchiave "
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		TblInput = TblInput & " where "
		TblInput = TblInput & "( "
		' The list holds at most the single account returned by F_ContoTransfersDaLoco. The inner
		' join also drops that account if its group has no gruppicoge row.
		TblInput = TblInput & " conti.idconto = " & F_ContoTransfersDaLoco()
		TblInput = TblInput & ") "
		TblInput = TblInput & " and not contoreport like '%.0'"
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport"
		CaricaCB(DcTransfer, TblInput, "NomeConto", "idconto")
		
		On Error Resume Next
		
		If IsNt(F_ContoTransfersDaLoco) = False Then
			DcTransfer.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoTransfersDaLoco)
			
		End If
		
	End Sub
	''' <summary>
	''' Reloads only DcSpese, using stricter rules than the expense query in Carica_Conti_C.
	''' </summary>
	Private Sub Carica_Conti_C_spese()
		
		TblInput = "select "
		TblInput = TblInput & " IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
		TblInput = TblInput & " IdProgetto,"
		TblInput = TblInput & " IdGruppoCoge,"
		TblInput = TblInput & " conti.IDTipoConto, "
		TblInput = TblInput & " conti.idmastro,  "
		TblInput = TblInput & " gruppicoge.budgetitem"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		TblInput = TblInput & " WHERE  "
		
		' Like with no wildcards is an exact comparison, so only a lowercased company name equal
		' to this literal switches the base branch from mastro 4 to budget items starting with
		' 050.030.
		If LCase(Nome_Azienda) Like "emergency" = False Then
			TblInput = TblInput & " ( conti.idmastro = 4"
		Else
			TblInput = TblInput & " ( gruppicoge.budgetitem like '050.030%'"
		End If
		TblInput = TblInput & " and conti.idprogetto = 10000001"
		TblInput = TblInput & " and not conti.idchiave  like '%.0' and not conti.idchiave  like '%.00'"
		' This filter sits inside the base branch's parentheses, so it narrows only the project
		' 10000001 accounts and not the report-project branch added below.
		If V_vellalor Then
			TblInput = TblInput & " and gruppicoge.budgetitem like 'V99.%'"
		End If
		
		TblInput = TblInput & " ) "
		
		If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
			TblInput = TblInput & " or "
			TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
			TblInput = TblInput & " and not conti.contoreport like '%.0'"
			' "not idmastro>4" keeps mastri up to 4. A row with a NULL idmastro makes the
			' comparison NULL and is excluded.
			TblInput = TblInput & " and  not conti.idmastro>4)"
		End If
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		
		CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
		
		On Error Resume Next
		
		If IsNt(C_ContoSpese_C) = False Then
			DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
		End If
	End Sub
	''' <summary>
	''' Stores the committed contact in C_Contatto, sets the text to the item's display text and
	''' hands focus to Command1. With no selected value it returns and changes nothing.
	''' </summary>
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		C_Contatto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		
		Command1.Enabled = True
		Command1.Focus()
		
	End Sub
	
	''' <summary>
	''' When an expense account is already set, entering the contact combo enables Command1 and
	''' jumps straight to it.
	''' </summary>
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		
		If IsNt(C_ContoSpese_C) = False Then
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Enter (13) is marked handled so the combo does not process it, then advances to Command1
	''' under the same expense-account condition as the Enter handler.
	''' </summary>
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			On Error Resume Next
			eventArgs.Handled = True
			If IsNt(C_ContoSpese_C) = False Then
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
		
	End Sub
	''' <summary>
	''' Returns True only when the transfer account already holds a positive net amount for this
	''' transaction number and office. For example, deposits of 500 and withdrawals of 200 give 300,
	''' which is True; equal sums give 0, which is False. It returns False on an empty or
	''' non-numeric number, an unset office, no rows, or an error, which is shown.
	''' </summary>
	Private Function ControllaCambio() As Boolean
		ControllaCambio = False
		If IsNt(Numerotransazione.Text) Then Exit Function
		If IsNt(C_SedeC) Then Exit Function
		If Not IsNumeric(Numerotransazione.Text) Then Exit Function
		sql = "SELECT sum (Eurodepositi-europrelievi) as Totale FROM PartitaDoppia "
		' The transaction text is concatenated directly into the SQL; the IsNumeric check above
		' keeps non-numeric text out.
		sql = sql & vbCrLf & " WHERE NumeroTransazione = " & Numerotransazione.Text
		sql = sql & vbCrLf & " and idsede = " & C_SedeC
		' The sum covers only rows posted to the account from F_ContoTransfers for that office,
		' not to other accounts of the transaction.
		sql = sql & vbCrLf & " and PartitaDoppia.idconto = " & F_ContoTransfers()
		Dim t As New ADODB.Recordset
		
		
		' An error is shown and leaves the result False.
		On Error GoTo chiudi
		t.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		
		If t.EOF = False Then
			' SUM over zero matching rows still returns one row, with Totale NULL, so EOF alone
			' cannot detect "no postings".
			If IsNt(t!Totale) = False Then
				If t!Totale > 0 Then
					ControllaCambio = True
				End If
			End If
		End If
		t.Close()
		t = Nothing
		Exit Function
chiudi: 
		MsgBox(Err.Description)
	End Function
	
	''' <summary>
	''' Any non-blank selection hides the picker and retranslates the labels at once.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			TraduciFormTransferhqToHq()
		End If
	End Sub
	
	''' <summary>
	''' The list is cleared before the three codes are added, so repeated focusing does not pile up
	''' duplicates. The current language from F_Lingua is preset and fully selected, so typing
	''' replaces it.
	''' </summary>
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		With ComboLingua
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With
		ComboLingua.Text = F_Lingua("")
		With ComboLingua
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Both Enter (13) and Tab (9) confirm the typed language, with the same effect as a
		' selection change.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				TraduciFormTransferhqToHq()
			End If
		End If
	End Sub
	''' <summary>
	''' The label set is chosen by Id_LinguaClient, not read from ComboLingua directly. Any code
	''' other than EN, ES, PO or FR, IT included, gets the Case Else texts.
	''' </summary>
	Private Sub TraduciFormTransferhqToHq()
		
		' Resume Next lets the remaining labels still be set if one assignment fails.
		On Error Resume Next
		
		Select Case Id_LinguaClient
			Case "EN"
				Label1.Text = "Date"
				Label10.Text = "Received"
				Label11.Text = "Record no."
				Label12.Text = "Expenses"
				Label13.Text = "From  Account"
				Label14.Text = "Field charged"
				Label15.Text = "Report Date"
				Label18.Text = "Currency"
				Label19.Text = "Rate"
				Label2.Text = "Project"
				Label20.Text = "Account for Transfers"
				Label21.Text = "Transfers Sent between Office"
				Label22.Text = "Office Charged"
				Label3.Text = "Description"
				Label4.Text = "GrossAmount"
				Label6.Text = "Local Expenses"
				Label7.Text = "Net €"
				Label8.Text = "Net Amount"
				Label9.Text = "BADGE"
				
			Case "ES"
				Label1.Text = "Fecha"
				Label10.Text = "Recebido"
				Label11.Text = "Registro N."
				Label12.Text = "Gastos"
				Label13.Text = "Da conta"
				Label14.Text = "Filial cobrada"
				Label15.Text = "Fecha del informe"
				Label18.Text = "Moeda"
				Label19.Text = "Tarifa"
				Label2.Text = "Projeto"
				Label20.Text = "Conta para transferências"
				Label21.Text = "Transferências enviadas entre Ramas"
				Label22.Text = "Rama cobrado"
				Label3.Text = "Descripción"
				Label4.Text = "Valor Bruto"
				Label6.Text = "Gastos Locales"
				Label7.Text = "€ netos"
				Label8.Text = "Valor líquido"
				Label9.Text = "BADGE"
				
			Case "PO"
				Label1.Text = "Data"
				Label10.Text = "Recibió"
				Label11.Text = "Registro Nr."
				Label12.Text = "Despesas"
				Label13.Text = "Da conta"
				Label14.Text = "Oficina cargada"
				Label15.Text = "Data do relatório"
				Label18.Text = "Divisa"
				Label19.Text = "Taxa"
				Label2.Text = "Proyecto"
				Label20.Text = "Cuenta para Transferencias"
				Label21.Text = "Transferencias enviadas entre oficinas"
				Label22.Text = "Oficina cargada"
				Label3.Text = "Descrição"
				Label4.Text = "Cantidad bruta"
				Label6.Text = "Despesas Locais"
				Label7.Text = "€ Net"
				Label8.Text = "Importe neto"
				Label9.Text = "BADGE"
				
			Case "FR"
				Label1.Text = "Date"
				Label10.Text = "Reçu"
				Label11.Text = "Enregistrez Nr."
				Label12.Text = "Dépenses"
				Label13.Text = "Du compte"
				Label14.Text = "Champ chargé"
				Label15.Text = "Date du compte rendu"
				Label18.Text = "Devise"
				Label19.Text = "Taux"
				Label2.Text = "Projet"
				Label20.Text = "Compte pour les transferts"
				Label21.Text = "Transferts envoyés entre bureaux"
				Label22.Text = "Bureau facturé"
				Label3.Text = "Description"
				Label4.Text = "Montant brut"
				Label6.Text = "Dépenses locales"
				Label7.Text = "€ net"
				Label8.Text = "Montant net"
				Label9.Text = "BADGE"
				
			Case Else
				Label1.Text = "Data"
				Label10.Text = "Received"
				Label11.Text = "Record Nr."
				Label12.Text = "Oneri"
				Label13.Text = "Dal Conto"
				Label14.Text = "Field charged"
				Label15.Text = "Data Report"
				Label18.Text = "Valuta"
				Label19.Text = "Tasso"
				Label2.Text = "Progetto"
				Label20.Text = "Conto Invio F.di"
				Label21.Text = "Trasf. Tra le Sedi"
				Label22.Text = "Office Charged"
				Label3.Text = "Description"
				Label4.Text = "Importo Totale"
				Label6.Text = "Oneri Locali"
				Label7.Text = "Netto €"
				Label8.Text = "Importo Netto"
				Label9.Text = "BADGE"
				
		End Select
		
	End Sub
	
End Class
