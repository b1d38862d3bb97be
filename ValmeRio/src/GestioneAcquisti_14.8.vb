' Drives a purchase-entry form: it resets the entry fields and the module-level account ids,
' builds SQL on the conti table to fill the budget-line, bank, tax and VAT combos, and relabels
' the controls for a language code. The built queries and the account ids (Cd_Progetto, Cd_conto,
' C_contoCp, C_ContoCp1, C_contoCp2) are shared module state that the loaders read after Azzera or
' other code sets them. CaricaConti must run CaricaDCBItemBLine first, because both write the same
' sql variable and each list is handed to CaricaCB before sql is rebuilt. The three option buttons
' act as one group, and any change re-runs the budget-line query with a different filter and
' display order.
Option Strict Off
Option Explicit On

Imports ADODB

Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Friend Class GestioneAcquisti_14
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Returns the form to a blank purchase: clears the entry fields, writes zero amounts, sets the
	''' combos back to "Seleziona" and zeroes Id_Acquisto and the contact and account ids.
	''' </summary>
	Private Sub Azzera()
		Errore_Dati = False
		
		C_Contatto = 0
		
		DataCombo1.Text = "Seleziona"
		DCSede.Text = ""
		DataCombo4.Text = ""
		
		EmolumentoNetto.Text = "0,00"
		
		NumeroTransazione.Text = ""
		N_Pagamento.Text = ""
		N_Pagamento1.Text = ""
		
		C_Contatto = 0
		CampoDes.Text = ""
		Me.DataReport.Text = ""
		NrPr.Text = ""
		DCProgetto.Text = "Seleziona"
		DCBItemTax.Text = "Seleziona"
		DCBItemB.Text = "Seleziona"
		DCBItemBLine.Text = "Seleziona"
		Id_Acquisto = 0
		Ref_Nr.Text = ""
		S_budget.Text = FormatNumber(0, 2)
		
		Saldo1.Text = FormatNumber(0, 2)
		
		Eurodepositi.Text = "0,00"
		
		EmolumentoNetto.Text = "0,00"
		
		Acconti.Text = "0,00"
		Acconti1.Text = "0,00"
		Acconti2.Text = "0,00"
		
		C_ContoCp1 = F_ContoIrpefLoco()
		
		C_contoCp2 = 0
		C_contoCp = 0
		
		DCBItemTax.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCp1)
		DCBItemVat.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp2)
	End Sub
	''' <summary>
	''' Only the button that becomes checked does any work: unchecking the other two raises their
	''' CheckedChanged with Checked False, and that is ignored, so the list is rebuilt once per
	''' click. eventSender is an Object, and .Checked resolves at run time because Option Strict is
	''' Off.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
			Call CaricaDCBItemBLine()
		End If
	End Sub
	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
			Call CaricaDCBItemBLine()
		End If
	End Sub
	Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
			Call CaricaDCBItemBLine()
		End If
	End Sub
	''' <summary>
	''' Builds the account query for DCBItemBLine from whichever option is checked, then puts
	''' Cd_conto back into the combo text. It returns at once when Cd_Progetto is empty per IsNt,
	''' leaving the list as it was.
	''' </summary>
	Private Sub CaricaDCBItemBLine()
		If IsNothing.IsNt(Cd_Progetto) = True Then Exit Sub
		' Option12, and the case with no option checked, lists accounts of project 10000001
		' together with those of the current project, labelled and sorted name first.
		If Option12.Checked = True Then
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
			' Every branch drops accounts that appear in tipoanagrafica and any contoreport ending
			' in ".0": "5.0" is excluded, "5.01" is kept.
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			If Not IsNothing.IsNt(Cd_Progetto) Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " ("
				sql = sql & vbCrLf & " (idprogetto =  " & Cd_Progetto & ") "
				sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
				sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
				sql = sql & vbCrLf & " and not (contoreport like '%.0')"
				sql = sql & vbCrLf & " )"
			End If
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		ElseIf Option10.Checked = True Then 
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNothing.IsNt(Cd_Progetto) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & CStr(Cd_Progetto)
			End If
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		ElseIf Option11.Checked = True Then 
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNothing.IsNt(Cd_Progetto) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & CStr(Cd_Progetto)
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
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " )"
			If Not IsNothing.IsNt(Cd_Progetto) Then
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
		' The alias NomeConto and the key idconto are the column names passed to CaricaCB, so each
		' branch must keep that alias.
		Call CaricaCB(DCBItemBLine, sql, "NomeConto", "idconto")
		' From here on, errors are skipped, and a failed lookup leaves the combo text unchanged.
		On Error Resume Next
		If IsNothing.IsNt(Cd_conto) Then Cd_conto = 0
		' The text expression repeats the one used by the chosen branch, so the shown text has the
		' same form as the list entries.
		If Option12.Checked = True Then
			DCBItemBLine.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
		ElseIf Option10.Checked = True Then 
			DCBItemBLine.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", Cd_conto)
		ElseIf Option11.Checked = True Then 
			DCBItemBLine.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
		Else
			DCBItemBLine.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
		End If
	End Sub
	''' <summary>
	''' Enter (13) or Tab (9) is swallowed, the text is cut to 50 characters and focus moves to
	''' NrPr. A 60-character entry keeps its first 50.
	''' </summary>
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim keyascii As Short = Asc(eventArgs.KeyChar)
		If keyascii = 13 Or keyascii = 9 Then
			eventArgs.Handled = True
			If Len(Ref_Nr.Text) > 50 Then
				Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
			End If
			NrPr.Focus()
		End If
	End Sub
	''' <summary>
	''' Also cuts to 50 on leaving, so a mouse exit gets the same limit as the key path.
	''' </summary>
	Private Sub Ref_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Leave
		On Error Resume Next
		If Len(Ref_Nr.Text) > 50 Then
			Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
		End If
	End Sub
	''' <summary>
	''' Swallows Enter in NrPr without moving focus.
	''' </summary>
	Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
		Dim keyascii As Short = Asc(eventArgs.KeyChar)
		If keyascii = 13 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Any arrival in NrPr sends focus straight on to DataCombo4, so Enter or Tab in Ref_Nr ends in
	''' DataCombo4.
	''' </summary>
	Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
		With NrPr
			.Select(0, Len(.Text))
			DataCombo4.Focus()
		End With
	End Sub
	
	''' <summary>
	''' Loads the four account combos for the current project: budget lines, bank accounts
	''' (DCBItemB), tax accounts and VAT accounts. It returns when Cd_Progetto is empty.
	''' </summary>
	Private Sub CaricaConti()
		Dim rs As ADODB.Recordset
		If IsNothing.IsNt(Cd_Progetto) = True Then Exit Sub
		Call CaricaDCBItemBLine()
		
		
		If Not IsNothing.IsNt(Cd_conto) Then
			DCBItemBLine.Text = CaricaValore("conti", IIf(Option10.Checked, "ContoReport + ' ' + NomeConto", "nomeconto + ' ' + contoreport"), "idconto", Cd_conto)
		End If
		
		
		sql = "select conti.idconto, "
		sql = sql & vbCrLf & " nomeconto + ' ' + contoreport  as nomeconto"
		sql = sql & vbCrLf & " from  conti "
		' AND binds tighter than OR, so this selects (C.IV.% with mastro 3) or (D.03.I with mastro
		' 2), and the ".0" exclusion applies to both.
		sql = sql & vbCrLf & " WHERE    ( (IdGruppi LIKE N'C.IV.%') AND (IDMastro = 3) OR"
		sql = sql & vbCrLf & " (IdGruppi = N'D.03.I') AND (IDMastro = 2))"
		sql = sql & vbCrLf & " and not (contoreport Like '%.0')"
		Call CaricaCB(DCBItemB, sql, "NomeConto", "idconto")
		On Error Resume Next
		DCBItemB.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
		
		sql = "select conti.idconto, "
		sql = sql & vbCrLf & " nomeconto + ' ' + contoreport  as nomeconto"
		sql = sql & vbCrLf & " from  conti "
		sql = sql & vbCrLf & "  where idprogetto = 10000001  and not contoreport like '%.0'"
		sql = sql & vbCrLf & " and ("
		' Opens the list of tax account ids. It takes F_ContoIrpefLoco and Id_ContoOneriLocali
		' when present, then adds each idconto held in BustePagaLocoLocalCharges.
		If Not IsNothing.IsNt(Id_ContoOneriLocali) And Not IsNothing.IsNt(F_ContoIrpefLoco) Then
			sql = sql & vbCrLf & " idconto = " & CStr(F_ContoIrpefLoco)
			sql = sql & vbCrLf & " or idconto = " & CStr(Id_ContoOneriLocali)
		ElseIf Not IsNothing.IsNt(F_ContoIrpefLoco) Then 
			sql = sql & vbCrLf & " idconto = " & CStr(F_ContoIrpefLoco)
		ElseIf Not IsNothing.IsNt(Id_ContoOneriLocali) Then 
			sql = sql & vbCrLf & " idconto = " & CStr(Id_ContoOneriLocali)
		End If
		Stringa = "select * from BustePagaLocoLocalCharges"
		
		rs = New ADODB.Recordset
		rs.Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		While rs.EOF = False
			If Not IsNothing.IsNt(rs.Fields("idconto").Value) Then
				' InStr, searching from character 70 on, tells whether an " idconto =" term has
				' already been written. If one has, the row is joined with "or"; if not, it
				' becomes the first term, and GoTo Esci skips the "or" line. With F_ContoIrpefLoco
				' = 7, no local-charges id and a table row of 12, the list reads "idconto = 7 or
				' idconto = 12".
				If InStr(70, sql, " idconto =") <> 0 Then
				Else
					sql = sql & vbCrLf & " idconto = " & rs.Fields("idconto").Value
					GoTo Esci
				End If
				sql = sql & vbCrLf & " or idconto = " & rs.Fields("idconto").Value
			End If
Esci: 
			rs.MoveNext()
		End While
		rs.Close()
		rs = Nothing
		sql = sql & vbCrLf & ")"
		Call CaricaCB(DCBItemTax, sql, "NomeConto", "idconto")
		
		On Error Resume Next
		
		DCBItemTax.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCp1)
		' VAT list: accounts of project 10000001 in mastro 2 (D.XI, D.XII groups) or mastro 3
		' (C.II) that are not in tipoanagrafica. Added to these are the current project's accounts
		' outside mastro 5, names starting "oneri non rend" in any project, and project-10000001
		' accounts whose names match the tax patterns below.
		sql = "select conti.idconto, "
		sql = sql & vbCrLf & " nomeconto + ' ' + contoreport  as nomeconto"
		sql = sql & vbCrLf & " from conti "
		sql = sql & vbCrLf & " WHERE "
		sql = sql & vbCrLf & " ( "
		sql = sql & vbCrLf & "   (conti.idprogetto = 10000001) and not  (contoreport Like '%.0')"
		sql = sql & vbCrLf & "   and  "
		sql = sql & vbCrLf & "       ("
		sql = sql & vbCrLf & "       (conti.idmastro=2) and (conti.idgruppi like 'D.XI.%' or  conti.idgruppi like 'D.XII.%')"
		sql = sql & vbCrLf & "        or (conti.idmastro=3 and (conti.idgruppi like 'C.II.%'))"
		sql = sql & vbCrLf & " )"
		sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T where t.idconto=conti.idconto)"
		sql = sql & vbCrLf & " )"
		If Not IsNothing.IsNt(Cd_Progetto) Then
			sql = sql & vbCrLf & " or ( "
			sql = sql & vbCrLf & " (conti.idprogetto = " & Cd_Progetto & " and not (contoreport Like '%.0')"
			sql = sql & vbCrLf & " and  not conti.idmastro=5)"
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & "  (conti.NomeConto like 'oneri non rend%') "
			sql = sql & vbCrLf & "  ) "
		End If
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%iva %') "
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%VAT%') "
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%V.A.T%') "
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%MWS %') "
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%M.W.S%') "
		sql = sql & vbCrLf & " or "
		' Patterns with a trailing space, such as '%iva %', need a space after the letters, so a
		' name ending in "iva" does not match.
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%igv %') "
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & "  (conti.idprogetto = 10000001 and conti.NomeConto like '%I.G.V%') "
		sql = sql & vbCrLf & " order by nomeconto + ' ' + contoreport"
		Call CaricaCB(DCBItemVat, sql, "NomeConto", "idconto")
		On Error Resume Next
		' Sets both texts after the VAT list is loaded, from the ids left in C_ContoCp1 and
		' C_contoCp2.
		DCBItemTax.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCp1)
		DCBItemVat.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp2)
	End Sub
	Private Sub S_budget_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S_budget.TextChanged
	End Sub
	Private Sub Saldo1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Saldo1.TextChanged
	End Sub
	
	Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click
	End Sub
	
	Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click
	End Sub
	
	
	''' <summary>
	''' A non-empty choice hides the combo and relabels the form. The relabelling selects its texts
	''' by Id_LinguaClient, not by the combo's text.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			Call TraduciFormGestioneAcquisti()
		End If
	End Sub
	''' <summary>
	''' The items are cleared and re-added on every entry, so repeated focus never duplicates them.
	''' The combo is then preset to F_Lingua("") with its text selected for overtyping.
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
	''' <summary>
	''' Enter or Tab with a value does the same as picking from the list.
	''' </summary>
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim keyascii As Short = Asc(eventArgs.KeyChar)
		If keyascii = 13 Or keyascii = 9 Then
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				Call TraduciFormGestioneAcquisti()
			End If
		End If
		' keyascii is never changed here, so the character is written back as typed and Handled is
		' set only for a Chr(0) key.
		eventArgs.KeyChar = Chr(keyascii)
		If (keyascii = 0) Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Sets the captions from Id_LinguaClient. EN, ES, PO and FR have their own texts, and any
	''' other value, IT included, takes Case Else. On Error Resume Next lets the remaining captions
	''' be set if one assignment fails.
	''' </summary>
	Private Sub TraduciFormGestioneAcquisti()
		
		On Error Resume Next
		
		Select Case Id_LinguaClient
			Case "EN"
				Frame1.Text = "Purchase"
				Frame3.Text = "Payment"
				Label1.Text = "Supplier"
				Label10.Text = "Taxes"
				Label11.Text = "Total amount"
				Label12.Text = "Description"
				Label13.Text = "Ref. Nr."
				Label14.Text = "VAT"
				Label15.Text = "Budget Item"
				Label16.Text = "Balance until now"
				Label17.Text = "Pr.Nt."
				Label2.Text = "Currency"
				Label20.Text = "View: Digit B.Items"
				Label21.Text = "Filter B.Items Progetto  A---->Z"
				Label22.Text = "Office Charged"
				Label23.Text = "Clear Filters"
				Label26.Text = "Amount"
				Label3.Text = "Field charged"
				Label34.Text = "Global Amount"
				Label35.Text = "Debit Record Nr."
				Label36.Text = "Purchase"
				Label37.Text = "Report Date"
				Label38.Text = "Project"
				Label4.Text = "Date"
				Label5.Text = "From"
				Label6.Text = "Payment  Record Nr."
				Label7.Text = "Taxes"
				Label8.Text = "Budget"
				Label9.Text = "Budget Item"
			Case "ES"
				Frame1.Text = "Compras"
				Frame3.Text = "Pagamento"
				Label1.Text = "Proveedor"
				Label10.Text = "Impostos"
				Label11.Text = "Montante total"
				Label12.Text = "Descripción"
				Label13.Text = "Ref. Nº."
				Label14.Text = "IVA"
				Label15.Text = "Itens de orçamento"
				Label16.Text = "Equilíbrio até agora"
				Label17.Text = "Pr.Nt."
				Label2.Text = "Moeda"
				Label20.Text = "Ver: Dígito B.Artículos"
				Label21.Text = "Filtro B.Itens Projeto A---->Z"
				Label22.Text = "Rama cobrado"
				Label23.Text = "Limpiar Filtros"
				Label26.Text = "Quantia"
				Label3.Text = "Filial cobrada"
				Label34.Text = "Montante global"
				Label35.Text = "Nº do registro de débito"
				Label36.Text = "Compras"
				Label37.Text = "Fecha del informe"
				Label38.Text = "Projeto"
				Label4.Text = "Fecha"
				Label5.Text = "De"
				Label6.Text = "Nº do registro de pago"
				Label7.Text = "Impostos"
				Label8.Text = "Presupuesto"
				Label9.Text = "Itens de orçamento"
			Case "PO"
				Frame1.Text = "Compras"
				Frame3.Text = "Pago"
				Label1.Text = "Fornecedor"
				Label10.Text = "Impuestos"
				Label11.Text = "Cantidad total"
				Label12.Text = "Descrição"
				Label13.Text = "Ref. Nº"
				Label14.Text = "IVA"
				Label15.Text = "Artículos presupuestarios"
				Label16.Text = "Saldo hasta ahora"
				Label17.Text = "Pr.Nt."
				Label2.Text = "Divisa"
				Label20.Text = "Visualizar: Dígito B.Itens"
				Label21.Text = "Filtro B.Artículos Proyecto A---->Z"
				Label22.Text = "Oficina cargada"
				Label23.Text = "Limpar filtros"
				Label26.Text = "Cantidad"
				Label3.Text = "Oficina cargada"
				Label34.Text = "Monto global"
				Label35.Text = "Registro de Débito No."
				Label36.Text = "Compras"
				Label37.Text = "Data do relatório"
				Label38.Text = "Proyecto"
				Label4.Text = "Data"
				Label5.Text = "De"
				Label6.Text = "Registro de Pago Nro."
				Label7.Text = "Impuestos"
				Label8.Text = "Orçamento"
				Label9.Text = "Artículos presupuestarios"
			Case "FR"
				Frame1.Text = "Achats"
				Frame3.Text = "Paiement"
				Label1.Text = "Fournisseur"
				Label10.Text = "Impôts"
				Label11.Text = "Montant total"
				Label12.Text = "Description"
				Label13.Text = "Réf. N°"
				Label14.Text = "T.V.A."
				Label15.Text = "Postes budgétaires"
				Label16.Text = "Solde jusqu'à présent"
				Label17.Text = "Pr.Nt."
				Label2.Text = "Devise"
				' ChrW(&HA0) is a no-break space, so "Vue :" is never split across lines.
				Label20.Text = "Vue" & ChrW(&HA0) & ":" & ChrW(&HA0) & "Chiffre B.Items"
				Label21.Text = "Filtrer B.Items Progetto A---->Z"
				Label22.Text = "Bureau facturé"
				Label23.Text = "Effacer les filtres"
				Label26.Text = "Montant"
				Label3.Text = "Champ chargé"
				Label34.Text = "Montant global"
				Label35.Text = "Numéro d’enregistrement de débit"
				Label36.Text = "Achats"
				Label37.Text = "Date du compte rendu"
				Label38.Text = "Projet"
				Label4.Text = "Date"
				Label5.Text = "Depuis"
				Label6.Text = "N° du relevé de paiement"
				Label7.Text = "Impôts"
				Label8.Text = "Budget"
				Label9.Text = "Postes budgétaires"
			Case Else
				Frame1.Text = "Purchase"
				Frame3.Text = "Pagamento"
				Label1.Text = "Fornitore"
				Label10.Text = "Taxes"
				Label11.Text = "Total Importo"
				Label12.Text = "Description"
				Label13.Text = "Ref. Nr."
				Label14.Text = "IVA"
				Label15.Text = "Budget Item"
				Label16.Text = "Saldi attuali"
				Label17.Text = "PR. Nt."
				Label2.Text = "Valuta"
				Label20.Text = "Vedi: Digit B.Items"
				Label21.Text = "Filter B.Items Progetto  A---->Z"
				Label22.Text = "Office Charged"
				Label23.Text = "Clear Filters"
				Label26.Text = "Importo"
				Label3.Text = "Field charged"
				Label34.Text = "Global Importo"
				Label35.Text = "Add. a Record Nr."
				Label36.Text = "Purchase"
				Label37.Text = "Data Report"
				Label38.Text = "Progetto"
				Label4.Text = "Data"
				Label5.Text = "Da"
				Label6.Text = "Pagamento  Record Nr."
				Label7.Text = "Taxes"
				Label8.Text = "Budget"
				Label9.Text = "Budget Item"
		End Select
	End Sub
End Class
