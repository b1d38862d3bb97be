' Drives the INPS and INAIL contribution fields of a payslip form and translates its captions.
' Pressing Enter in a rate field turns taxable pay and the rate into a total contribution.
' Pressing Enter in a quota field splits that total into an employee share (total times quota) and
' an employer remainder. The Calcola routines work the other way, deriving the total and quota
' from the entered shares. All state lives in the controls' Text values and the ImportoConVirgola
' buffer, so each rate must be confirmed before its quota, because the quota step reads the total
' the rate step wrote.
Option Strict Off
Option Explicit On
Partial Friend Class Gestionebustepagadipendenti_14
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Confirms the INPS rate: Tab only fills empty fields, while Enter also normalises the rate
	''' and recomputes TotaleInps before moving on to the quota field.
	''' </summary>
	Private Sub AlInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlInps.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' On Tab (code 9), empty QuotaInail and AlInps fields get a default of 1 and focus stays
		' on the rate.
		If KeyAscii = 9 Then
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(AlInps.Text) Then AlInps.Text = 1
			AlInps.Focus()
			KeyAscii = 0
		End If
		
		If KeyAscii = 13 Then
			' Marking the key handled stops the Enter character from reaching the text box.
			eventArgs.Handled = True
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(AlInps.Text) Then AlInps.Text = 1
			' The rate is staged in ImportoConVirgola and passed to ControllaVirgola, and the
			' formatted text is built from that variable rather than from the raw field.
			ImportoConVirgola = AlInps.Text
			ControllaVirgola(ImportoConVirgola)
			AlInps.Text = FormatNumber(ImportoConVirgola, 2)
			' TotaleInps is taxable pay times the rate percentage, to two decimals; for example
			' 1000 taxable at 33,00 gives 1000 × 33 / 100 = 330.
			TotaleInps.Text = Math.Round((CDbl(ImponibileInps.Text) + 0) * (CDbl(AlInps.Text) + 0) / 100, 2)
			QuotaInps.Focus()
			KeyAscii = 0
		End If
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry means the first keystroke replaces the old value instead
	''' of appending to it.
	''' </summary>
	Private Sub AlInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlInail.Enter
		With AlInail
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' INAIL counterpart of AlInps_KeyPress, feeding TotaleInail and then focusing QuotaInail.
	''' </summary>
	Private Sub AlInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlInail.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 9 Then
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(AlInail.Text) Then AlInail.Text = 1
			AlInail.Focus()
			KeyAscii = 0
		End If
		
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(AlInail.Text) Then AlInail.Text = 1
			ImportoConVirgola = AlInail.Text
			ControllaVirgola(ImportoConVirgola)
			' The INAIL rate keeps three decimals, where the INPS rate keeps two.
			AlInail.Text = FormatNumber(ImportoConVirgola, 3)
			' For example 2000 taxable at 0,500 gives 2000 × 0.5 / 100 = 10,00 in TotaleInail.
			TotaleInail.Text = Math.Round((CDbl(ImponibileInail.Text) + 0) * (CDbl(AlInail.Text) + 0) / 100, 2)
			QuotaInail.Focus()
			KeyAscii = 0
		End If
	End Sub
	
	Private Sub QuotaInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaInps.Enter
		With QuotaInps
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Splits the INPS total between employee and employer once the quota is confirmed with Enter;
	''' TotaleInps must already hold the result of the rate step.
	''' </summary>
	Private Sub QuotaInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaInps.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 9 Then
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(QuotaInps.Text) Then QuotaInps.Text = 1
			QuotaInps.Focus()
		End If
		
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(QuotaInps.Text) Then QuotaInps.Text = 1
			ImportoConVirgola = QuotaInps.Text
			ControllaVirgola(ImportoConVirgola)
			' The quota is a fraction of the total, not a percentage, and keeps four decimals.
			QuotaInps.Text = FormatNumber(ImportoConVirgola, 4)

			' The employee share is total times quota; for example 330 × 0,3333 = 109,989, which
			' rounds to 109,99.
			InpsDipendente.Text = FormatNumber(CStr(Math.Round((CDbl(TotaleInps.Text) + 0) * (CDbl(QuotaInps.Text) + 0), 2)), 2)
			' The employer share is computed from the already rounded employee text, so the two
			' parts always add back to the total, as in 330 − 109,99 = 220,01.
			InpsDatore.Text = FormatNumber(CStr(Math.Round(CDbl(TotaleInps.Text) + 0 - (CDbl(InpsDipendente.Text) + 0), 2)), 2)
			InpsDipendente.Focus()
			
		End If
	End Sub
	
	Private Sub QuotaInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaInail.Enter
		With QuotaInail
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' INAIL counterpart of QuotaInps_KeyPress; only Enter is handled here, and it fills
	''' InailDipendente and InailDatore from TotaleInail.
	''' </summary>
	Private Sub QuotaInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaInail.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(QuotaInail.Text) Then QuotaInail.Text = 1
			If IsNothing.IsNt(QuotaInps.Text) Then QuotaInps.Text = 1
			If Not IsNothing.IsNt(QuotaInail.Text) Then
				ImportoConVirgola = QuotaInail.Text
				ControllaVirgola(ImportoConVirgola)
				QuotaInail.Text = FormatNumber(ImportoConVirgola, 4)
			Else
				' CDbl parses with the current culture, so this literal and the "0,00"-style
				' defaults assume a comma decimal separator.
				QuotaInail.Text = "1,0000"
			End If
			InailDipendente.Text = FormatNumber(CStr(Math.Round((CDbl(TotaleInail.Text) + 0) * (CDbl(QuotaInail.Text) + 0), 2)), 2)
			InailDatore.Text = FormatNumber(CStr(Math.Round(CDbl(TotaleInail.Text) + 0 - (CDbl(InailDipendente.Text) + 0), 2)), 2)
			InailDipendente.Focus()
			KeyAscii = 0
		End If
	End Sub
	
	''' <summary>
	''' Works backwards from the employee share: the total is the employee amount divided by the
	''' quota, and the employer gets the rest. The × 100 in numerator and denominator cancel out.
	''' </summary>
	Private Sub Calcola_Inail_Totale()
		
		If IsNothing.IsNt(TotaleInail.Text) Then TotaleInail.Text = "0,00"
		' Nothing is recomputed when IsNothing.IsNt holds for both the employee and the employer
		' field.
		If IsNothing.IsNt(InailDipendente.Text) And IsNothing.IsNt(InailDatore.Text) Then Exit Sub
		
		If Not IsNumeric(InailDipendente.Text) Then InailDipendente.Text = 0
		
		If Not IsNumeric(QuotaInail.Text) Then
			
			' A missing or non-numeric quota defaults to 0,3333, or to 1,0000 for the two company
			' names below.
			QuotaInail.Text = "0,3333"
			
			' Like is used here without wildcards, so the lowercased company name must equal
			' "emergency" or "fondazione" exactly.
			If LCase(ApriDbSede.Nome_Azienda) Like "emergency" Or LCase(ApriDbSede.Nome_Azienda) Like "fondazione" Then
				
				QuotaInail.Text = "1,0000"
				
			End If
			
		End If
		
		Dim InailDolVar As Double
		' The division only runs when IsNothing.IsNt does not hold for the numeric quota.
		If Not IsNothing.IsNt(CDbl(QuotaInail.Text) + 0) Then
			' For example, an employee share of 3,33 at quota 0,3333 gives 9,991 → InailTotale
			' 9,99 and InailDatore 6,66.
			InailDolVar = Math.Round((CDbl(InailDipendente.Text) + 0) * 100 / ((CDbl(QuotaInail.Text) + 0) * 100), 4)
			InailTotale.Text = FormatNumber(InailDolVar, 2)
			InailDatore.Text = FormatNumber(CDbl(InailTotale.Text) - CDbl(InailDipendente.Text), 2)
			
		End If
		
		If IsNothing.IsNt(InailTotale.Text) Then InailTotale.Text = FormatNumber(0, 2)
		
	End Sub
	
	''' <summary>
	''' Works forwards from both shares: the total is their sum and the quota is the employee part
	''' of it. If the result can't be used, it falls back to deriving the total from the quota.
	''' </summary>
	Private Sub Calcola_Inail_Totale_1()
		
		If IsNothing.IsNt(TotaleInail.Text) Then TotaleInail.Text = "0,00"

		If Not IsNumeric(InailDipendente.Text) Then InailDipendente.Text = 0
		If Not IsNumeric(InailDatore.Text) Then InailDatore.Text = 0
		Dim InailTotaleVar As Double
		Dim QuotaInailVar As Decimal
		Dim InailDipendenteVar As Double
		InailDipendenteVar = InailDipendente.Text
		Dim InailDatoreVar As Double
		InailDatoreVar = InailDatore.Text
		InailTotaleVar = Math.Round(InailDipendenteVar + InailDatoreVar, 2)
		
		' The quota is only derived when IsNothing.IsNt holds for neither the total nor the
		' employer share; otherwise Calcola_Inail_Totale takes over.
		If Not IsNothing.IsNt(InailTotaleVar) And Not IsNothing.IsNt(InailDatoreVar) Then
			
			' For example, 3,33 employee + 6,66 employer = 9,99 total, and 3,33 / 9,99 = 0,3333.
			QuotaInailVar = Math.Round(InailDipendenteVar / InailTotaleVar, 4)
			QuotaInail.Text = FormatNumber(QuotaInailVar, 4)
			InailTotale.Text = FormatNumber(InailTotaleVar, 2)
		Else
			Calcola_Inail_Totale()

			
		End If
	End Sub
	
	''' <summary>
	''' Load does no work, so the fields start with whatever values they were given before the form
	''' is shown.
	''' </summary>
	Private Sub Gestionebustepagadipendenti_14_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
	End Sub
	
	''' <summary>
	''' INPS counterpart of Calcola_Inail_Totale_1, falling back to Calcola_inps_Totale.
	''' </summary>
	Private Sub Calcola_inps_Totale_1()
		
		If IsNothing.IsNt(TotaleInps.Text) Then TotaleInps.Text = "0,00"

		If Not IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = 0
		If Not IsNumeric(InpsDatore.Text) Then InpsDatore.Text = 0
		Dim InpsTotaleVar As Double
		Dim QuotaInpsVar As Decimal
		Dim InpsDipendenteVar As Double
		InpsDipendenteVar = InpsDipendente.Text
		Dim InpsDatoreVar As Double
		InpsDatoreVar = InpsDatore.Text
		InpsTotaleVar = Math.Round(InpsDipendenteVar + InpsDatoreVar, 2)
		If Not IsNothing.IsNt(InpsTotaleVar) And Not IsNothing.IsNt(InpsDatoreVar) Then
			
			' For example, 109,99 employee + 220,01 employer = 330 total, and the quota is 0,3333.
			QuotaInpsVar = Math.Round(InpsDipendenteVar / InpsTotaleVar, 4)
			QuotaInps.Text = FormatNumber(QuotaInpsVar, 4)
			InpsTotale.Text = FormatNumber(InpsTotaleVar, 2)
		Else
			Calcola_inps_Totale()

		End If
	End Sub
	
	''' <summary>
	''' INPS counterpart of Calcola_Inail_Totale. It also fills empty INAIL total, taxable and
	''' employee fields with "0,00" before working on the INPS figures.
	''' </summary>
	Private Sub Calcola_inps_Totale()
		
		If IsNothing.IsNt(TotaleInps.Text) Then TotaleInps.Text = "0,00"
		
		If IsNothing.IsNt(ImponibileInps.Text) Then ImponibileInps.Text = "0,00"
		If IsNothing.IsNt(InpsDipendente.Text) Then InpsDipendente.Text = "0,00"
		
		If IsNothing.IsNt(TotaleInail.Text) Then TotaleInail.Text = "0,00"
		If IsNothing.IsNt(ImponibileInail.Text) Then ImponibileInail.Text = "0,00"
		If IsNothing.IsNt(InailDipendente.Text) Then InailDipendente.Text = "0,00"
		
		
		If Not IsNumeric(InpsDipendente.Text) Then InpsDipendente.Text = 0
		
		If Not IsNumeric(QuotaInps.Text) Then
			
			' Same quota defaults as the INAIL routine: 0,3333, or 1,0000 for the two exact
			' company names.
			QuotaInps.Text = "0,3333"
			
			If LCase(ApriDbSede.Nome_Azienda) Like "emergency" Or LCase(ApriDbSede.Nome_Azienda) Like "fondazione" Then
				
				QuotaInps.Text = "1,0000"
				
			End If
			
		End If
		
		Dim InpsTotaleVar As Double
		If Not IsNothing.IsNt(CDbl(QuotaInps.Text) + 0) Then
			' For example, an employee share of 109,99 at quota 0,3333 gives 330,0030 → InpsTotale
			' 330,00 and InpsDatore 220,01.
			InpsTotaleVar = Math.Round((CDbl(InpsDipendente.Text) + 0) * 100 / ((CDbl(QuotaInps.Text) + 0) * 100), 4)
			InpsTotale.Text = FormatNumber(InpsTotaleVar, 2)
			InpsDatore.Text = FormatNumber(CDbl(InpsTotale.Text) - CDbl(InpsDipendente.Text), 2)
			
		End If
		
		If IsNothing.IsNt(InpsTotale.Text) Then InpsTotale.Text = FormatNumber(0, 2)

		If IsNothing.IsNt(InpsTotale.Text) Then InpsTotale.Text = FormatNumber(0, 2)
		
	End Sub
	
	''' <summary>
	''' Sets the frame and label captions from the language code in Id_LinguaClient; any code other
	''' than EN, ES, PO or FR gets the Italian captions.
	''' </summary>
	Private Sub TraduciFormGestionebustepagadipendenti()
		' If one caption assignment fails, the error is skipped and the remaining captions are
		' still set.
		On Error Resume Next
		
		Select Case Id_LinguaClient
			
			Case "EN"
				
				Frame1.Text = "Fees"
				Frame2.Text = "Staff charges"
				Label1.Text = "Collaborator"
				Label10.Text = "Ratable"
				Label12.Text = "Description"
				Label13.Text = "Ref. Nr."
				Label14.Text = "Rate"
				Label15.Text = "Total Amount"
				' The INPS and INAIL captions are the same in every language branch.
				Label16.Text = "INPS"
				Label17.Text = "INAIL"
				Label18.Text = "Employee"
				Label19.Text = "Rate - Perc."
				Label2.Text = "Clear filters"
				Label20.Text = "NGO"
				Label21.Text = "Total"
				Label22.Text = "Amount"
				Label23.Text = "Other Funds"
				Label24.Text = "Project A ----> Z"
				Label25.Text = "Net income tax"
				Label26.Text = "Advance"
				Label27.Text = "Other deductions for prepaid expenses"
				Label28.Text = "Net salary"
				Label29.Text = "View: Digit B.Items"
				Label3.Text = "Debit or Credit"
				Label30.Text = "Pr.Nt."
				Label31.Text = "Rounding Current"
				Label34.Text = "Net fee"
				Label35.Text = "Transaction Nr."
				Label36.Text = "Payslip Management"
				Label37.Text = "Report Date"
				Label38.Text = "Project"
				Label4.Text = "Payslip Date"
				Label40.Text = "Tax Deductions"
				Label44.Text = "Total Taxable"
				Label5.Text = "Branch"
				Label6.Text = "Field"
				Label7.Text = "Currency"
				Label8.Text = "Rounding previous"
				Label9.Text = "Budget Item"
				
			Case "ES"
				
				Frame1.Text = "Honorarios"
				Frame2.Text = "Gastos de personal"
				Label1.Text = "Colaborador"
				Label10.Text = "Tasable"
				Label12.Text = "Descripción"
				Label13.Text = "Ref. Nº."
				Label14.Text = "Tarifa"
				Label15.Text = "Remuneración total"
				Label16.Text = "INPS"
				Label17.Text = "INAIL"
				Label18.Text = "Empleado"
				Label19.Text = "Cuota"
				Label2.Text = "Limpiar Filtros"
				Label20.Text = "Ong"
				Label21.Text = "Monto Global"
				Label22.Text = "Importe"
				Label23.Text = "Otros Fondos"
				Label24.Text = "Proyecto A ----> Z"
				Label25.Text = "Impuesto neto de renta"
				Label26.Text = "Avances"
				Label27.Text = "Deducciones por gastos anticipado"
				Label28.Text = "Salario neto"
				Label29.Text = "Ver: Dígito B.Artículos"
				Label3.Text = "Débito o Crédito"
				Label30.Text = "Pr.Nt."
				Label31.Text = "Redondeo Actual"
				Label34.Text = "Honorarios Netos"
				Label35.Text = "Transacción Número"
				Label36.Text = "Gestión de Boleta de pago"
				Label37.Text = "Informe Fecha"
				Label38.Text = "Proyecto"
				Label4.Text = "Fecha B.Pago"
				Label40.Text = "Gastos Fiscales."
				Label44.Text = "Total imponible"
				Label5.Text = "Rama Principal"
				Label6.Text = "Rama Adm."
				Label7.Text = "Moneda"
				Label8.Text = "Redondeo Anterior"
				Label9.Text = "Itens de orçamento"
				
				
			Case "PO"
				
				Frame1.Text = "Emolumentos"
				Frame2.Text = "Taxas de segurança"
				Label1.Text = "Colaborador"
				Label10.Text = "Tributável"
				Label12.Text = "Descrição"
				Label13.Text = "Ref. Nº"
				Label14.Text = "Tarifa"
				Label15.Text = "Remuneração total"
				Label16.Text = "INPS"
				Label17.Text = "INAIL"
				Label18.Text = "Empregado"
				Label19.Text = "Taxa"
				Label2.Text = "Limpar filtros"
				Label20.Text = "Ong"
				Label21.Text = "Total"
				Label22.Text = "Valor"
				Label23.Text = "Outros fundos"
				Label24.Text = "Projeto A ----> Z"
				Label25.Text = "Imposto de renda Net"
				Label26.Text = "Adiantamentos"
				Label27.Text = "Outras deduções de despesas antecipadas"
				Label28.Text = "Bag Net"
				Label29.Text = "Visualizar: Dígito B.Itens"
				Label3.Text = "Dívida ou Reversão"
				Label30.Text = "Pr.Nt."
				Label31.Text = "Arredondamento atual"
				Label34.Text = "Emolumentos Net"
				Label35.Text = "Transações Número"
				Label36.Text = "Gestão de Folha de Pagamento"
				Label37.Text = "Data do relatório"
				Label38.Text = "Projeto"
				Label4.Text = "Data Folha de p."
				Label40.Text = "Despesas fiscais"
				Label44.Text = "Total de Tributável"
				Label5.Text = "Filial Comp."
				Label6.Text = "Filial debitado"
				Label7.Text = "Moeda"
				Label8.Text = "Completando anterior"
				Label9.Text = "Artículos presupuestarios"
				
			Case "FR"
				
				Frame1.Text = "Émoluments"
				Frame2.Text = "Dépense de sûreté"
				Label1.Text = "Collaborateur"
				Label10.Text = "Imposable"
				Label12.Text = "Description"
				Label13.Text = "Réf. N°"
				Label14.Text = "Taux"
				Label15.Text = "Rémunération totale"
				Label16.Text = "INPS"
				Label17.Text = "INAIL"
				Label18.Text = "Employé"
				Label19.Text = "Taux"
				Label2.Text = "Effacer les filtres"
				Label20.Text = "Ong"
				Label21.Text = "Total"
				Label22.Text = "Montant"
				Label23.Text = "Autres fonds"
				Label24.Text = "Projet A ----> Z"
				Label25.Text = "Charge nette d'impôt"
				Label26.Text = "Avances"
				Label27.Text = "Autres déductions pour dépenses prévues"
				Label28.Text = "Filet"
				Label29.Text = "Vue : Chiffre B.Items"
				Label3.Text = "Dette ou Reversal"
				Label30.Text = "Pr.Nt."
				Label31.Text = "Arrondi actuel"
				Label34.Text = "Émoluments net"
				Label35.Text = "Transactions Nombre"
				Label36.Text = "Gestion de Bulletin paie"
				Label37.Text = "Date du rapport"
				Label38.Text = "Projet"
				Label4.Text = "Date Bulletin"
				Label40.Text = "Les charges d'impôts"
				Label44.Text = "Total taxable"
				Label5.Text = "Branche Compétence"
				Label6.Text = "Branche Adm"
				Label7.Text = "Devise"
				Label8.Text = "Arrondir précédente"
				Label9.Text = "Postes budgétaires"
				
				
			' The Italian captions are also used when the language code is empty or unknown.
			Case Else
				
				Frame1.Text = "Emolumenti"
				Frame2.Text = "Oneri Previdenza"
				Label1.Text = "Collaboratore"
				Label10.Text = "Imponibile"
				Label12.Text = "Descrizione"
				Label13.Text = "Ref. Nr."
				Label14.Text = "Aliquota"
				Label15.Text = "Totale emolumento"
				Label16.Text = "INPS"
				Label17.Text = "INAIL"
				Label18.Text = "Dipendente"
				Label19.Text = "Quota Perc."
				Label2.Text = "Elimina Filtri"
				Label20.Text = "Ong"
				Label21.Text = "Totale"
				Label22.Text = "Importo"
				Label23.Text = "Altri Fondi"
				Label24.Text = "Progetto A---->Z"
				Label25.Text = "Netto Irpef"
				Label26.Text = "Acconti"
				Label27.Text = "Altre trattenute per spese anticipate"
				Label28.Text = "Netto in busta"
				Label29.Text = "Visualizza: Digit B.Items"
				Label3.Text = "Debito o Storno"
				Label30.Text = "PR. Nt."
				Label31.Text = "Arrotondamento Attuale"
				Label34.Text = "Emolumento netto"
				Label35.Text = "Numero transazione"
				Label36.Text = "Gestione  Buste Paga"
				Label37.Text = "Data report"
				Label38.Text = "Progetto"
				Label4.Text = "Data busta"
				Label40.Text = "Oneri Fiscali"
				Label44.Text = "Totale Imponibile"
				Label5.Text = "Sede Competenza"
				Label6.Text = "Sede Amministrativa"
				Label7.Text = "Valuta"
				Label8.Text = "Arrotondamento precedente"
				Label9.Text = "Budget Item"
				
				
		End Select
		
	End Sub
	
End Class
