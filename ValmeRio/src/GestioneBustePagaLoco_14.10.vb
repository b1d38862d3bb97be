' Builds SQL text for the form's lookup combos and fills them through
' CaricaValoriControlli.CaricaCB, then shows the current value with CaricaValore: budget items
' from conti, offices from elencosedi, and cash or bank accounts for the current project. The
' budget-item query depends on which of Option10, Option11 or Option12 is checked and on whether
' Cd_Progetto is set. The three loaders share the sql field, so each one overwrites whatever the
' previous one left there. Command39 opens the local staff tables form for the resolved office and
' hides this one, and TraduciFormGestioneBustePagaLoco sets the captions according to
' Id_LinguaClient.
Partial Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fills DCBItem with budget-item accounts, leaving out any idconto listed in tipoanagrafica
	''' and any ContoReport ending in ".0". Every branch aliases the display text as NomeConto, so
	''' the same display and value member names work for all of them.
	''' </summary>
	Private Sub CaricaDcBitem()
		' Option12 lists the accounts of project 10000001 together with those of Cd_Progetto when
		' it is set. The two groups are joined by OR, and each group carries its own copy of the
		' exclusions.
		If Option12.Checked = True Then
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
			
			' Without a project only the first parenthesised group is emitted, so the list holds
			' just the accounts of 10000001.
			If IsNothing.IsNt(Cd_Progetto) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " ("
				sql = sql & vbCrLf & " (idprogetto =  " & Cd_Progetto & ") "
				sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
				sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " )"
			End If
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		Else
			' Option10 puts the report code first in the text and sorts by it, so items read like
			' "1.2 Salaries" in code order instead of by name.
			If Option10.Checked = True Then
				sql = "SELECT  "
				sql = sql & vbCrLf & " Idconto, "
				sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
				sql = sql & vbCrLf & " From conti "
				sql = sql & vbCrLf & " where ("
				' Unlike the Option12 branch, only one project is used here: Cd_Progetto when it
				' is set, otherwise 10000001.
				sql = sql & vbCrLf & " idprogetto =  "
				If IsNothing.IsNt(Cd_Progetto) = True Then
					sql = sql & vbCrLf & " 10000001"
				Else
					' The id is appended with no line break, directly after "idprogetto =  ",
					' giving for example "idprogetto =  25".
					sql &= Cd_Progetto
				End If
				sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
				sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " )"
				sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
			Else
				' Option11 uses the single-project filter of Option10 but the name-first text and
				' ordering of Option12.
				If Option11.Checked = True Then
					sql = "SELECT  "
					sql = sql & vbCrLf & " Idconto, "
					sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
					sql = sql & vbCrLf & " From conti "
					sql = sql & vbCrLf & " where ("
					sql = sql & vbCrLf & " idprogetto =  "
					If IsNothing.IsNt(Cd_Progetto) = True Then
						sql = sql & vbCrLf & " 10000001"
					Else
						sql &= Cd_Progetto
					End If
					sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
					sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
					sql = sql & vbCrLf & " and not (contoreport like '%.0')"
					sql = sql & vbCrLf & " )"
					sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				Else
					' With none of the three options checked, the query is the same as the
					' Option12 one.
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
					
					If IsNothing.IsNt(Cd_Progetto) = False Then
						sql = sql & vbCrLf & " or "
						sql = sql & vbCrLf & " ("
						sql = sql & vbCrLf & " (idprogetto =  " & Cd_Progetto & ") "
						sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
						sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
						sql = sql & vbCrLf & " and not (contoreport like '%.0')"
						sql = sql & vbCrLf & " )"
					End If
					sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
				End If
			End If
		End If
		
		
		' After the list is loaded, the current Cd_conto is shown by looking up its name and
		' report code in the same "name code" format that most branches use.
		CaricaValoriControlli.CaricaCB(DCBItem, sql, "NomeConto", "idconto")
		
		' Any error from the lookup, for example when Cd_conto has no matching row, is skipped,
		' and DCBItem keeps whatever text CaricaCB left in it.
		On Error Resume Next
		DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
		
		
	End Sub
	
	''' <summary>
	''' Loads the same city list into both the competence office combo and the administrative office
	''' combo, then shows the city for each stored id.
	''' </summary>
	Private Sub CaricaDcSedi()
		' Missing office ids are set to 0 so that the later CaricaValore calls always receive a
		' number. The shared fields themselves are changed here, which later code will also see.
		If IsNothing.IsNt(C_SedeCompetenza) = True Then
			C_SedeCompetenza = 0
		End If
		If IsNothing.IsNt(C_SedeAmm) = True Then
			C_SedeAmm = 0
		End If
		
		sql = "SELECT  "
		sql = sql & vbCrLf & " Idsede, "
		sql = sql & vbCrLf & " città "
		sql = sql & vbCrLf & " From elencosedi "
		sql = sql & vbCrLf & " ORDER BY città"
		
		' The query is built once and reused for both combos, so both list every office sorted by
		' city.
		CaricaValoriControlli.CaricaCB(DCSede, sql, "Città", "idsede")
		
		CaricaValoriControlli.CaricaCB(DCSedeAmm, sql, "Città", "idsede")
		On Error Resume Next
		
		On Error Resume Next
		
		
		' Errors from these lookups are skipped, so an id with no matching office leaves the combo
		' text unchanged.
		DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		
		DCSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
	End Sub
	
	''' <summary>
	''' Fills DcBanca with the accounts matched by StringaFinCashLoco plus, optionally, the
	''' F_AnticipiEspatriati account. Nothing is loaded when no project is selected.
	''' </summary>
	Private Sub CaricaDcBanca()
		Dim Numero, IdGruppo As Integer
		Dim Gruppodb, Grcash, GrBank, GrFinCash, GrAlmeno, GrTuttemie As Double
		
		If IsNothing.IsNt(Cd_Progetto) = True Then
			Exit Sub
		End If
		
		
		' Reads the cash and bank group settings into the local variables before the query text is
		' built.
		IdgruppoLeggiCash(GrAlmeno, GrBank, Grcash, Gruppodb, GrFinCash, GrTuttemie, Numero)
		
		'stringa tenuta x marcare i nc dei cassieri
		Stringa = ".0"
		
		
		sql = "select conti.idconto, "
		sql = sql & vbCrLf & " conti.NomeConto"
		sql = sql & vbCrLf & " from  conti "
		sql = sql & vbCrLf & " where  "
		
		' The opening parenthesis here and the closing one after the optional OR keep the two
		' account conditions together, so the ".0" exclusion below applies to both of them.
		sql = sql & vbCrLf & " (" & StringaFinCashLoco()
		' When F_AnticipiEspatriati has a value, its account is added by id, giving for example
		' "(cash condition) or (Conti.idconto = 42)".
		If IsNothing.IsNt(F_AnticipiEspatriati) = False Then
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " (Conti.idconto = " & F_AnticipiEspatriati() & ")"
		End If
		sql = sql & vbCrLf & ")"
		
		' Accounts whose IdChiave ends in ".0", the marker noted above, are left out of the list.
		sql = sql & vbCrLf & " and not (IdChiave Like '%.0')"
		
		CaricaValoriControlli.CaricaCB(DcBanca, sql, "NomeConto", "idconto")
		On Error Resume Next
		
	End Sub
	
	''' <summary>
	''' Opens the local staff basic table form for a single office and hides this form.
	''' </summary>
	Private Sub Command39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command39.Click
		If IsNothing.IsNt(C_SedeCompetenza) = True Then
			Exit Sub
		End If
		' The administrative office takes precedence when it is set. For example, competence
		' office 3 and administrative office 5 give F_sede = 5, while with no administrative
		' office F_sede stays 3. A competence office is required in both cases, otherwise the
		' method ends at the first check.
		F_sede = C_SedeCompetenza
		If IsNothing.IsNt(C_SedeAmm) = False Then
			F_sede = C_SedeAmm
		End If
		If IsNothing.IsNt(F_sede) = True Then
			Exit Sub
		End If
		' Office 1 is excluded, so a resolved F_sede of 1 does nothing.
		If F_sede = 1 Then
			Exit Sub
		End If
		' Both flags are set before LoadForm runs, so they are already in place while the tables
		' form loads.
		C_Personalizza = False
		Ripeti = True
		
		' The busy cursor covers the time LoadForm takes and is reset only after this form is
		' hidden.
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		
		TreatForms.LoadForm("LocalStaffBasicTable", True)
		
		
		
		
		Me.Hide()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	
	
	''' <summary>
	''' Sets the captions of the button, the frame and the labels for the client language code. On
	''' Error Resume Next lets the remaining assignments run if one of them fails.
	''' </summary>
	Private Sub TraduciFormGestioneBustePagaLoco()
		On Error Resume Next
		' Only "EN", "ES", "PO" and "FR" have their own texts; any other code, including an empty
		' one, falls to Case Else.
		Select Case Id_LinguaClient
			
			Case "EN"
				
				
				Command39.Text = "Locali Staff Charges - Tables"
				Frame2.Text = "Payment"
				Label1.Text = "Local Staff"
				Label10.Text = "Staff"
				Label11.Text = "Gross Amount"
				Label12.Text = "Description"
				Label13.Text = "Ref. Nr."
				Label14.Text = "NGO"
				Label15.Text = "Field charged"
				Label16.Text = "Balance until now"
				Label17.Text = "Advance"
				Label18.Text = "Advance Record Nr."
				Label19.Text = "Payed Amount"
				Label2.Text = "Currency"
				Label20.Text = "View: Digit B.Items"
				Label21.Text = "Only B.Items Project A---->Z"
				Label22.Text = "Office Charged"
				Label23.Text = "Clear filters"
				Label24.Text = "Local Charges"
				Label25.Text = "Total expenses"
				Label26.Text = "Loan"
				Label27.Text = "Pr.Nt."
				Label28.Text = "NGO"
				Label29.Text = "Staff"
				Label3.Text = "Debit or Credit"
				Label34.Text = "Debit"
				Label35.Text = "Debit Record Nr."
				Label36.Text = "Local Staff"
				Label37.Text = "Report Date"
				Label38.Text = "Project"
				Label4.Text = "Date"
				Label5.Text = "From"
				Label6.Text = "Payment Record Nr."
				Label7.Text = "Charge to"
				Label8.Text = "Budget"
				Label9.Text = "Budget Item"
				' The four LabelOneri captions get the same text within each language.
				LabelOneri0.Text = "Local Charges"
				LabelOneri1.Text = "Local Charges"
				LabelOneri2.Text = "Local Charges"
				LabelOneri3.Text = "Local Charges"
			Case "ES"
				
				Command39.Text = "Tabla Cargos Personal Local"
				Frame2.Text = "Pagamento"
				Label1.Text = "Personal Local"
				Label10.Text = "Funcionários"
				Label11.Text = "Valor Bruto"
				Label12.Text = "Descripción"
				Label13.Text = "Ref. Nº."
				Label14.Text = "ONG"
				Label15.Text = "Filial cobrada"
				Label16.Text = "Equilíbrio até agora"
				Label17.Text = "Avançar"
				Label18.Text = "Antecipado Registro Nº."
				Label19.Text = "Valor pago"
				Label2.Text = "Moeda"
				Label20.Text = "Ver: Dígito B.Artículos"
				Label21.Text = "Sólo B. Elementos Proyecto A---->Z"
				Label22.Text = "Rama cobrado"
				Label23.Text = "Limpiar Filtros"
				Label24.Text = "Taxas locais"
				Label25.Text = "Gastos totales"
				Label26.Text = "Préstamo"
				Label27.Text = "Pr.Nt."
				Label28.Text = "ONG"
				Label29.Text = "Funcionários"
				Label3.Text = "Débito ou Crédito"
				Label34.Text = "Débito"
				Label35.Text = "Nº do registro de débito"
				Label36.Text = "Personal Local"
				Label37.Text = "Fecha del informe"
				Label38.Text = "Projeto"
				Label4.Text = "Fecha"
				Label5.Text = "De"
				Label6.Text = "Pagamento Rec. Nº."
				Label7.Text = "Cobrar para"
				Label8.Text = "Presupuesto"
				Label9.Text = "Itens de orçamento"
				LabelOneri0.Text = "Cargos Locales"
				LabelOneri1.Text = "Cargos Locales"
				LabelOneri2.Text = "Cargos Locales"
				LabelOneri3.Text = "Cargos Locales"
			Case "PO"
				
				Command39.Text = "Tabela Encargos funcionários locais"
				Frame2.Text = "Pago"
				Label1.Text = "Staff local"
				Label10.Text = "Personal"
				Label11.Text = "Cantidad bruta"
				Label12.Text = "Descrição"
				Label13.Text = "Ref. Nº"
				Label14.Text = "ONG"
				Label15.Text = "Oficina cargada"
				Label16.Text = "Saldo hasta ahora"
				Label17.Text = "Avance"
				Label18.Text = "Anticipado Registro No."
				Label19.Text = "Monto pagado"
				Label2.Text = "Divisa"
				Label20.Text = "Visualizar: Dígito B.Itens"
				Label21.Text = "Somente B.Items Projeto A---->Z"
				Label22.Text = "Oficina cargada"
				Label23.Text = "Limpar filtros"
				Label24.Text = "Cargos locales"
				Label25.Text = "Despesas totais"
				Label26.Text = "Préstamo"
				Label27.Text = "Pr.Nt."
				Label28.Text = "ONG"
				Label29.Text = "Personal"
				Label3.Text = "Débito o crédito"
				Label34.Text = "Débito"
				Label35.Text = "Registro de Débito No."
				Label36.Text = "Staff local"
				Label37.Text = "Data do relatório"
				Label38.Text = "Proyecto"
				Label4.Text = "Data"
				Label5.Text = "De"
				Label6.Text = "Rec. de pago. Nro."
				Label7.Text = "Cargar a"
				Label8.Text = "Orçamento"
				Label9.Text = "Artículos presupuestarios"
				LabelOneri0.Text = "Tarifas locais"
				LabelOneri1.Text = "Tarifas locais"
				LabelOneri2.Text = "Tarifas locais"
				LabelOneri3.Text = "Tarifas locais"
			Case "FR"
				
				Command39.Text = "Tableau redevances personnel local"
				Frame2.Text = "Paiement"
				Label1.Text = "Personnel local"
				Label10.Text = "Personnel"
				Label11.Text = "Montant brut"
				Label12.Text = "Description"
				Label13.Text = "Réf. N°"
				Label14.Text = "ONG"
				Label15.Text = "Champ chargé"
				Label16.Text = "Solde jusqu'à présent"
				Label17.Text = "Avance"
				Label18.Text = "Avancé Numéro d'enregistrement"
				Label19.Text = "Montant payé"
				Label2.Text = "Devise"
				Label20.Text = "Vue : Chiffre B.Items"
				Label21.Text = "Uniquement le projet B.Items A---->Z"
				Label22.Text = "Bureau facturé"
				Label23.Text = "Effacer les filtres"
				Label24.Text = "Frais locaux"
				Label25.Text = "Dépenses totales"
				Label26.Text = "Prêt"
				Label27.Text = "Pr.Nt."
				Label28.Text = "ONG"
				Label29.Text = "Personnel"
				Label3.Text = "Débit ou crédit"
				Label34.Text = "Débit"
				Label35.Text = "Numéro d’enregistrement de débit"
				Label36.Text = "Personnel local"
				Label37.Text = "Date du compte rendu"
				Label38.Text = "Projet"
				Label4.Text = "Date"
				Label5.Text = "Depuis"
				Label6.Text = "Rec. de paiement. N°"
				Label7.Text = "Imputer au"
				Label8.Text = "Budget"
				Label9.Text = "Postes budgétaires"
				LabelOneri0.Text = "Taxes locales"
				LabelOneri1.Text = "Taxes locales"
				LabelOneri2.Text = "Taxes locales"
				LabelOneri3.Text = "Taxes locales"
				
			' Default captions, used for any language code not listed above.
			Case Else
				
				Command39.Text = "Tabella Oneri Locali Staff"
				Frame2.Text = "Pagamento"
				Label1.Text = "Local Staff"
				Label10.Text = "Staff"
				Label11.Text = "Importo Totale"
				Label12.Text = "Description"
				Label13.Text = "Ref. Nr."
				Label14.Text = "ONG"
				Label15.Text = "Field charged"
				Label16.Text = "Saldi attuali"
				Label17.Text = "Anticipo"
				Label18.Text = "Anticipi Record Nr."
				Label19.Text = "Importo Pagato"
				Label2.Text = "Valuta"
				Label20.Text = "Visualizza: Digit B.Items"
				Label21.Text = "Solo B.Items Progetto A---->Z"
				Label22.Text = "Office Charged"
				Label23.Text = "Elimina Filtri"
				Label24.Text = "Oneri Locali"
				Label25.Text = "Totale spese"
				Label26.Text = "Prestito"
				Label27.Text = "PR. Nt."
				Label28.Text = "ONG"
				Label29.Text = "Staff"
				Label3.Text = "Dare o Avere"
				Label34.Text = "Dare"
				Label35.Text = "Add. a Record Nr."
				Label36.Text = "Local Staff"
				Label37.Text = "Data Report"
				Label38.Text = "Progetto"
				Label4.Text = "Data"
				Label5.Text = "Da"
				Label6.Text = "Pagam.Rec. Nr."
				Label7.Text = "Addebita a"
				Label8.Text = "Budget"
				Label9.Text = "Budget Item"
				LabelOneri0.Text = "Oneri Locali"
				LabelOneri1.Text = "Oneri Locali"
				LabelOneri2.Text = "Oneri Locali"
				LabelOneri3.Text = "Oneri Locali"
		End Select
	End Sub
End Class
